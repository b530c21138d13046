Imports System.IO

''' <summary>J2 save and load, J10 copy, J11 property bag.</summary>
Public Class PersistTests

    ''' <summary>Every setting of the panel away from its default, the image a file of the page's folder.</summary>
    Private Shared Sub SetEverySetting(ByVal page As HostPage)
        ' Every assignment here moves a setting away from its default, so a later save, load or
        ' copy that dropped any of them would show up as a mismatch in the tests that call this.
        With page.Panel
            .m_BackgroundColor1 = "ARGB:FF112233"
            .m_BackgroundColor2 = "GlobalColor3"
            .m_GradientStyle = 3
            .m_dockingEnabled = True
            .m_dockingPosition = OBJPanel.DockingPosition.POS_TOP_RIGHT
            .m_extensibleChecked = True
            ' The image is made inside the page's folder, which lets the save store it as a path
            ' under IMAGES and the load turn it back into a full path.
            .m_BodyBGFilename = page.MakeImage("bg.png", 40, 30, Color.Red)
            .m_BodyBGBitmapKeepRatio = OBJPanel.BgBitmapKeepRatio
        End With
    End Sub

    <Test>
    Public Sub SavedDesktopPanelLoadsBack()
        Dim page As New HostPage()
        SetEverySetting(page)
        Dim pageFile As String = Path.Combine(page.Folder, "page.lmpage")
        page.Kernel.SavePage(pageFile, page.Panel)
        Dim text As String = File.ReadAllText(pageFile)
        ' The docking position is expected in the file by its enum name, not by its number.
        StringAssert.Contains("""m_dockingPosition"":""POS_TOP_RIGHT""", text)
        StringAssert.Contains("""m_BodyBGFilename"":""IMAGES", text)

        ' A second HostPage on the same folder stands for the host opening the project again, so
        ' the load must find the image in the project.
        Dim loaded As New HostPage(False, page.Folder)
        Assert.IsTrue(loaded.Kernel.LoadPage(pageFile, loaded.Panel))
        With loaded.Panel
            Assert.AreEqual({"ARGB:FF112233", "GlobalColor3"}, {.m_BackgroundColor1, .m_BackgroundColor2})
            Assert.AreEqual(3, .m_GradientStyle)
            Assert.IsTrue(.m_dockingEnabled)
            ' The loaded field is compared with the enum's integer value, so only the number has
            ' to survive the round trip.
            Assert.AreEqual(CInt(OBJPanel.DockingPosition.POS_TOP_RIGHT), .m_dockingPosition)
            Assert.IsTrue(.m_extensibleChecked)
            ' The saved IMAGES path comes back joined to the project folder, for example Folder
            ' plus IMAGES plus bg.png.
            Assert.AreEqual(Path.Combine(page.Folder, "IMAGES", "bg.png"), .m_BodyBGFilename)
            Assert.AreEqual(OBJPanel.BgBitmapKeepRatio, .m_BodyBGBitmapKeepRatio)
        End With
        ' Having full width checked in the saved page is expected to make the loaded panel's
        ' wrapper object full width as well.
        Assert.IsTrue(loaded.PanelObject.IsFullWidth)
    End Sub

    <Test>
    Public Sub SavedMobilePanelLoadsBack()
        Dim page As New HostPage(True)
        page.Panel.m_BackgroundColor1 = "GlobalColor2"
        page.Panel.m_GradientStyle = 5
        page.Panel.m_dockingEnabled = True
        Dim pageFile As String = Path.Combine(page.Folder, "page.lmpage")
        page.Kernel.SavePage(pageFile, page.Panel)
        ' A mobile page leaves docking out of the file altogether.
        StringAssert.DoesNotContain("m_dockingEnabled", File.ReadAllText(pageFile))

        Dim loaded As New HostPage(True, page.Folder)
        Assert.IsTrue(loaded.Kernel.LoadPage(pageFile, loaded.Panel))
        Assert.AreEqual("GlobalColor2", loaded.Panel.m_BackgroundColor1)
        Assert.AreEqual(5, loaded.Panel.m_GradientStyle)
        ' So docking, set true before the save, comes back false on a mobile page.
        Assert.IsFalse(loaded.Panel.m_dockingEnabled)
    End Sub

    ''' <summary>A page file written by hand: the version, the marker tag, then the panel's strings.</summary>
    Private Shared Function LoadHandMade(ByVal mobile As Boolean, ByVal ParamArray lines() As String) As HostPage
        Dim page As New HostPage(mobile)
        Dim pageFile As String = Path.Combine(page.Folder, "old.lmpage")
        ' Lines are joined with a line feed and end with one, as the loader reads them.
        File.WriteAllText(pageFile, String.Join(vbLf, lines) & vbLf)
        ' A gradient of 2 is set before loading, so a test can tell whether the load left the
        ' gradient alone.
        page.Panel.m_GradientStyle = 2
        Assert.IsTrue(page.Kernel.LoadPage(pageFile, page.Panel))
        Return page
    End Function

    <Test>
    Public Sub OlderPagesLoadTheirFormats()
        ' The old desktop format has a single colour line, so the gradient keeps the 2 set before
        ' loading.
        Dim desktop As HostPage = LoadHandMade(False, "9.5.0.0", "Panel {", "ARGB:FF445566")
        Assert.AreEqual("ARGB:FF445566", desktop.Panel.m_BackgroundColor1)
        Assert.AreEqual(2, desktop.Panel.m_GradientStyle)

        ' The old mobile format carries two colours and then the gradient, here 4.
        Dim mobile As HostPage = LoadHandMade(True, "9.5.0.0", "Panel {", "ARGB:FF010203", "GlobalColor4", "4")
        Assert.AreEqual({"ARGB:FF010203", "GlobalColor4"}, {mobile.Panel.m_BackgroundColor1, mobile.Panel.m_BackgroundColor2})
        Assert.AreEqual(4, mobile.Panel.m_GradientStyle)

        ' A gradient of "NULL" is not applied, so the 2 from before the load stays.
        Dim nullGradient As HostPage = LoadHandMade(True, "9.5.0.0", "Panel {", "ARGB:FF010203", "GlobalColor4", "NULL")
        Assert.AreEqual(2, nullGradient.Panel.m_GradientStyle)
    End Sub

    <Test>
    Public Sub JsonPageWithMissingKeysOrFile()
        ' No m_extensibleChecked and no image keys: full width off, no image, stretch.
        Dim bare As HostPage = LoadHandMade(False, "10.0.0.0", "Panel {",
            "{""m_BackgroundColor1"":""ARGB:FF000000"",""m_BackgroundColor2"":""ARGB:FFFFFFFF"",""m_GradientStyle"":""NULL"",""m_dockingEnabled"":false,""m_dockingPosition"":""POS_BOTTOM_LEFT""}")
        ' Here too "NULL" leaves the gradient at 2, while the docking name is still read.
        Assert.AreEqual(2, bare.Panel.m_GradientStyle)
        Assert.AreEqual(CInt(OBJPanel.DockingPosition.POS_BOTTOM_LEFT), bare.Panel.m_dockingPosition)
        Assert.IsFalse(bare.Panel.m_extensibleChecked)
        Assert.AreEqual("", bare.Panel.m_BodyBGFilename)
        ' With no keep-ratio key the image mode falls back to stretch.
        Assert.AreEqual(OBJPanel.BgBitmapStretch, bare.Panel.m_BodyBGBitmapKeepRatio)

        ' The image named by the page is not in the project: it is dropped.
        Dim missing As HostPage = LoadHandMade(False, "10.0.0.0", "Panel {",
            "{""m_BackgroundColor1"":""ARGB:FF000000"",""m_BackgroundColor2"":""ARGB:FFFFFFFF"",""m_GradientStyle"":""1"",""m_dockingEnabled"":false,""m_dockingPosition"":""POS_CENTER_CENTER"",""m_extensibleChecked"":false,""m_BodyBGFilename"":""IMAGES/gone.png"",""m_BodyBGBitmapKeepRatio"":1}")
        ' A gradient written as the string "1" is parsed to the number 1.
        Assert.AreEqual(1, missing.Panel.m_GradientStyle)
        ' The image names a file that is not in the project, so the filename ends up empty even
        ' though the key is there.
        Assert.AreEqual("", missing.Panel.m_BodyBGFilename)
    End Sub

    <Test>
    Public Sub DuplicateCopiesSettings()
        Dim page As New HostPage()
        SetEverySetting(page)
        ' The copy comes from the kernel, which must hand back a new OBJPanel holding the same
        ' settings.
        Dim copy As OBJPanel = CType(page.Kernel.DuplicateObject(page.Panel), OBJPanel)
        Assert.AreNotSame(page.Panel, copy)
        Assert.AreEqual({"ARGB:FF112233", "GlobalColor3", page.Panel.m_BodyBGFilename}, {copy.m_BackgroundColor1, copy.m_BackgroundColor2, copy.m_BodyBGFilename})
        Assert.AreEqual({3, CInt(OBJPanel.DockingPosition.POS_TOP_RIGHT), OBJPanel.BgBitmapKeepRatio}, {copy.m_GradientStyle, copy.m_dockingPosition, copy.m_BodyBGBitmapKeepRatio})
        Assert.IsTrue(copy.m_dockingEnabled And copy.m_extensibleChecked)
        ' The copy's own wrapper is expected to be full width; the source's wrapper stays not full
        ' width, because there the setting was only assigned to the field.
        Assert.IsTrue(copy.m_objectwrp.IsFullWidth)
        Assert.IsFalse(page.PanelObject.IsFullWidth)
    End Sub

    <Test>
    Public Sub PropertyBagSetsOrLeavesValues()
        Dim page As New HostPage()
        ' The bag uses its own key names; DivBgImg, a relative path, becomes a full path under the
        ' folder with its slashes turned into backslashes.
        page.Panel.ApplyPropertyBag("{""BackgroundColor1"":""ARGB:FF123456"",""BackgroundColor2"":""GlobalColor2"",""GradientStyle"":""4"",""DivBgImg"":""images/bg.png""}")
        Assert.AreEqual({"ARGB:FF123456", "GlobalColor2"}, {page.Panel.m_BackgroundColor1, page.Panel.m_BackgroundColor2})
        Assert.AreEqual(4, page.Panel.m_GradientStyle)
        Assert.AreEqual(Path.Combine(page.Folder, "images", "bg.png").Replace("/", "\"), page.Panel.m_BodyBGFilename)

        ' "NULL" and a gradient of "-1" are read as "leave as is", so every value set by the first
        ' bag is kept.
        page.Panel.ApplyPropertyBag("{""BackgroundColor1"":""NULL"",""BackgroundColor2"":""NULL"",""GradientStyle"":""-1"",""DivBgImg"":""NULL""}")
        Assert.AreEqual({"ARGB:FF123456", "GlobalColor2"}, {page.Panel.m_BackgroundColor1, page.Panel.m_BackgroundColor2})
        Assert.AreEqual(4, page.Panel.m_GradientStyle)
        StringAssert.EndsWith("\images\bg.png", page.Panel.m_BodyBGFilename)
    End Sub

End Class
