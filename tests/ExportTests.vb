Imports System.IO
Imports LMHypKernelWrp10

''' <summary>J4 and J5: the panel's page exported by the host's sequence.</summary>
Public Class ExportTests

    ''' <summary>
    ''' ExportPage writes the page under the "web" subfolder and returns the path of the file
    ''' written; the whole file is read back as text.
    ''' </summary>
    Private Shared Function Exported(ByVal page As HostPage) As String
        Return File.ReadAllText(page.Kernel.ExportPage(Path.Combine(page.Folder, "web"), page.Panel))
    End Function

    <Test>
    Public Sub PlainPanelExportsItsRuleDivAndScript()
        Dim page As New HostPage()
        page.PanelObject.x = 20
        page.PanelObject.y = 30
        page.Panel.m_BackgroundColor1 = "GlobalColor3"
        Dim html As String = Exported(page)
        ' The rule takes left and top from the object's x and y, keeps the default 480 x 480 size
        ' with zero paddings, and writes the opaque palette colour as rgba with alpha 1.000.
        StringAssert.Contains("#panel1{position:absolute;left:20px;top:30px;width:480px;height:480px;z-index:1;padding-left:0px;padding-top:0px;padding-right:0px;padding-bottom:0px;background-color: rgba(51, 102, 153, 1.000); ", html)
        ' Even a solid fill writes the filter, with start and end both #FF336699: alpha FF, then
        ' RGB 51, 102, 153 in hex.
        StringAssert.Contains("startColorstr=#FF336699,endColorstr=#FF336699, gradientType=1);}", html)
        StringAssert.Contains("<div class='object-is-container' id='panel1'>" & vbLf & "</div>", html)
        StringAssert.Contains("LMObjects[objindex++] = LMDiv('panel1');" & vbLf & "});", html)
        ' Without the extensible option, no _extensible element is written.
        StringAssert.DoesNotContain("_extensible", html)
    End Sub

    <Test>
    Public Sub GradientAndPaddingShapeTheRule()
        Dim page As New HostPage()
        page.Panel.m_BackgroundColor1 = "GlobalColor3"
        page.Panel.m_BackgroundColor2 = "ARGB:80FF0000"
        page.Panel.m_GradientStyle = 2
        page.PanelObject.padding_left = 10
        page.PanelObject.padding_top = 20
        Dim html As String = Exported(page)
        ' Width and height are 480 less the paddings on each axis: 480 - 10 - 0 = 470 and 480 - 20
        ' - 0 = 460.
        StringAssert.Contains("width:470px;height:460px;", html)
        StringAssert.Contains("padding-left:10px;padding-top:20px;padding-right:0px;padding-bottom:0px;", html)
        ' Style 2 runs "to bottom"; alpha &H80 = 128 becomes 128 / 255 = 0.502, written with three
        ' decimals.
        StringAssert.Contains("background-image: linear-gradient(to bottom, rgba(51, 102, 153, 1.000) 0%, rgba(255, 0, 0, 0.502) 100%);", html)
        ' The filter keeps the AARRGGBB form with 80 as alpha, and uses gradientType=0 for this
        ' vertical style against 1 for the solid fill.
        StringAssert.Contains("startColorstr=#FF336699,endColorstr=#80FF0000, gradientType=0);", html)
        ' With a gradient, the colour is written only as background-image and no background-color
        ' appears.
        StringAssert.DoesNotContain("background-color", html)

        ' With a child, the colours go to the Alpha div behind the children.
        page.Kernel.CreateObject("text1", "LMText.dll", page.PanelObject)
        ' Once the panel holds a child, the gradient moves to panel1Alpha, stretched over the
        ' whole panel, and panel1NoAlpha is positioned relatively after it.
        html = Exported(page)
        StringAssert.Contains("#panel1Alpha {position:absolute;left:0px;top:0px;width:100%;height:100%; background-image: -ms-linear-gradient(top", html)
        StringAssert.Contains("#panel1NoAlpha {position:relative;}", html)
        StringAssert.Contains("<div id='panel1Alpha'></div>" & vbLf & "    <div id='panel1NoAlpha'></div>", html)
    End Sub

    <Test>
    Public Sub FullWidthPanelGetsPlaceholderAndExtensibleBox()
        Dim page As New HostPage()
        page.PanelObject.y = 150
        page.PanelObject.margin_top = 20
        page.PanelObject.padding_top = 20
        page.PanelObject.padding_bottom = 20
        page.PanelObject.floating = LMFloatingAttributes.LM_FLOATING_YES
        page.Panel.m_extensibleChecked = True
        Dim html As String = Exported(page)
        ' A floating panel with extensible on leaves a relative, float:left placeholder of its
        ' design width in the flow, while the panel itself goes full width.
        StringAssert.Contains("#panel1_placeholder{position:relative;width:480px;height:auto;float:left;z-index:1;padding-left:0px;padding-top:0px;padding-right:0px;padding-bottom:0px;display:block;}", html)
        ' The inner height is 480 - 20 - 20 = 440, and the top and bottom paddings move onto the
        ' _extensible box.
        StringAssert.Contains("#panel1_extensible {position:relative;left:0px;height:440px;top:0px;width:480px;padding-top:20px;padding-bottom:20px;", html)
        ' The placeholder's inner box keeps the full 480 height and is centred by margin:auto.
        StringAssert.Contains("#panel1_placeholder_extensible {position:relative;left:0px;height:480px;top:0px;width:480px; margin:auto}", html)
        StringAssert.Contains("#panel1{position:absolute;width:100%;height:auto;", html)
        ' top is 150 - 20 = 130px, since margin_top is written separately; min-width keeps the
        ' panel at least its design width of 480.
        StringAssert.Contains("right:0;left:0;top:130px;margin-top:20px;margin-bottom:0px;min-width:480px;", html)
        StringAssert.Contains("<div class='object-is-container' id='panel1_placeholder'>" & vbLf & "<div class='object-is-container' id='panel1_placeholder_extensible'></div></div>", html)
        StringAssert.Contains("<div class='object-is-container' id='panel1'>" & vbLf & "    <div class='object-is-container' id='panel1_extensible'>" & vbLf & "    </div>" & vbLf & "</div>", html)
        ' At load the panel is moved into body and its top is taken from the placeholder's
        ' position, so the full-width panel follows the placeholder's place in the page.
        StringAssert.Contains("$('#panel1').detach().appendTo('body');" & vbLf & "$('#panel1').css('top',$('#panel1_placeholder').position().top +'px')", html)

        ' Hidden at load: the placeholder is not shown either.
        page.PanelObject.IsInitialyVisible = False
        ' The placeholder rule then ends with display:none instead of display:block.
        StringAssert.Contains("display:none;}", Exported(page))
    End Sub

    <Test>
    Public Sub DockedPanelIsFixedToItsCorner()
        Dim page As New HostPage()
        page.Panel.m_dockingEnabled = True
        page.Panel.m_dockingPosition = OBJPanel.DockingPosition.POS_BOTTOM_CENTER
        Dim html As String = Exported(page)
        ' Set in place, added, or (top) taken out.
        StringAssert.Contains("#panel1{position:fixed;left:0;width:480px;height:480px;z-index:9999;padding-left:0px;padding-top:0px;padding-right:0px;padding-bottom:0px;-webkit-transform:translate3d(0px, 0px, 0px);right:0;bottom:0;margin-top:0;margin-bottom:0;margin-left:auto;margin-right:auto;", html)
        ' For a docked panel, the move into body comes right after the LMDiv registration.
        StringAssert.Contains("LMDiv('panel1');" & vbLf & "$('#panel1').detach().appendTo('body');", html)

        ' Docked and full width: no placeholder, and the panel is moved only once.
        page.PanelObject.floating = LMFloatingAttributes.LM_FLOATING_YES
        page.Panel.m_extensibleChecked = True
        html = Exported(page)
        StringAssert.DoesNotContain("_placeholder", html)
        ' Splitting on "detach()" yields one more piece than there are occurrences, so Length - 1
        ' counts them and must be exactly one.
        Assert.AreEqual(1, html.Split({"detach()"}, StringSplitOptions.None).Length - 1)
    End Sub

    <Test>
    Public Sub BackgroundImageIsCopiedWithResizedCopies()
        Dim page As New HostPage()
        page.PanelObject.w = 500
        page.PanelObject.h = 300
        page.Panel.m_BodyBGFilename = page.MakeImage("photo.jpg", 1600, 1200, Color.Green)
        Dim html As String = Exported(page)
        Dim images As String = Path.Combine(page.Folder, "web", "images")
        ' With an image, the rule opens with a fully transparent background colour, alpha 0.000.
        StringAssert.Contains("#panel1{ background-color: rgba(255, 255, 255, 0.000); ", html)
        ' The CSS points to the resized copy, drawn with cover and centred.
        StringAssert.Contains("; background-image: url(""images/photo_LMResized_2.jpg""); background-position: center center; background-size: cover}", html)
        Assert.IsTrue(File.Exists(Path.Combine(images, "photo.jpg")))
        Using copy As New Bitmap(Path.Combine(images, "photo_LMResized_2.jpg"))
            ' 640 x 480 keeps the source's 4:3 ratio and still covers the 500 x 300 object, since
            ' 640 >= 500 and 480 >= 300.
            Assert.AreEqual(New Size(640, 480), copy.Size)
        End Using
        ' The images folder holds exactly two files: the original and its single resized copy.
        Assert.AreEqual(2, Directory.GetFiles(images).Length)

        ' An image near the object's size is used as it is.
        page.Panel.m_BodyBGFilename = page.MakeImage("small.png", 600, 400, Color.Green)
        ' A 600 x 400 image for the 500 x 300 object gets no resized copy, and the CSS keeps the
        ' original name.
        StringAssert.Contains("url(""images/small.png"")", Exported(page))

        ' A file of another kind is left out.
        page.Panel.m_BodyBGFilename = Path.Combine(page.Folder, "notes.txt")
        File.WriteAllText(page.Panel.m_BodyBGFilename, "text")
        ' A .txt file produces no url( at all.
        StringAssert.DoesNotContain("url(", Exported(page))

        ' An upper-case extension: the copy is written under the name that the CSS gives.
        page.Panel.m_BodyBGFilename = page.MakeImage("upper.JPG", 1600, 1200, Color.Green)
        ' The upper-case extension is kept both in the CSS name and in the file written, so the
        ' two names match exactly.
        StringAssert.Contains("url(""images/upper_LMResized_2.JPG"")", Exported(page))
        Assert.IsTrue(File.Exists(Path.Combine(images, "upper_LMResized_2.JPG")))
    End Sub

    <Test>
    Public Sub MobilePanelIsWrappedInItsContainerAndLink()
        Dim page As New HostPage(True)
        page.PanelObject.padding_top = 5
        page.PanelObject.padding_bottom = 5
        Dim html As String = Exported(page)
        ' On mobile the rule is relative at full width, with min-height 90px = 100 - 5 - 5, and
        ' text-align:center from the LM_CHILDS_CENTER default.
        StringAssert.Contains("#panel1{position:relative;width:100%;height:auto;min-height:90px;z-index:1;text-align:center;padding-left:0px;padding-top:5px;", html)
        ' The container's 3px top and bottom margins are the mobile defaults checked in
        ' CreateTests.
        StringAssert.Contains("#panel1_container{display: inline-block; float: left; height: auto; width: 100%; min-height: 90px; margin-left: 0px; margin-right: 0px; margin-top: 3px; margin-bottom: 3px;overflow: hidden;}", html)
        StringAssert.Contains("<div class='object-is-container action-on-element-container' id='panel1'>", html)
        ' At load the panel is wrapped in an anchor, which carries the container rule above.
        StringAssert.Contains("$(""#panel1"").wrap($('<a id=""panel1_container"" class=""element-container""></a>'));", html)

        ' GetBranch(0, Nothing) is called before Branches(0) is used; its LinkTo "contact" is then
        ' written as href "contact.html" with a slide transition.
        page.PanelObject.GetBranch(0, Nothing)
        page.PanelObject.Branches(0).LinkTo = "contact"
        page.PanelObject.autoheight = False
        page.PanelObject.DockInParent = True
        html = Exported(page)
        StringAssert.Contains("<a id=""panel1_container"" class=""element-container"" href=""contact.html"" data-transition=""slide""></a>", html)
        ' With autoheight off, the height is fixed at 90px = 100 - 5 - 5.
        StringAssert.Contains("height: 90px; width: 100%; min-height: 80px;", html)
        ' DockInParent adds position: static, width 100% and the full height of 100px.
        StringAssert.Contains("padding-top: 5px; padding-bottom: 5px; position: static; width: 100%; height: 100px;}", html)

        ' Full width in percent of the width and both margins: 300 + 10 + 10 gives 3% a margin, 2% a padding.
        page.PanelObject.w = 300
        page.PanelObject.margin_left = 10
        page.PanelObject.margin_right = 10
        page.PanelObject.padding_left = 8
        page.PanelObject.padding_right = 8
        html = Exported(page)
        ' The total is 300 + 10 + 10 = 320; a padding of 8 is 2.5% of it, written as 2%, so the
        ' panel is 100 - 2 x 2 = 96% wide.
        StringAssert.Contains("width:96%;", html)
        ' A margin of 10 is about 3.1% of 320, written as 3%, so the container is 100 - 2 x 3 =
        ' 94% wide.
        StringAssert.Contains(" width: 94%;", html)

        ' A background image keeps the container rule that holds the float and margins.
        page.Panel.m_BodyBGFilename = page.MakeImage("photo.jpg", 600, 400, Color.Green)
        html = Exported(page)
        StringAssert.Contains("#panel1_container{display: inline-block; float: left;", html)
        ' The 600 x 400 image needs no resized copy and is linked under its own name.
        StringAssert.Contains("background-image: url(""images/photo.jpg"")", html)
    End Sub

End Class
