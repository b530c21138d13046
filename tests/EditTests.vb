Imports System.ComponentModel
Imports LMWebCreatorKernelRes10
Imports LMUtilRes10

''' <summary>J6 the property tab, J7 the property grid.</summary>
Public Class EditTests

    ''' <summary>
    ''' Runs after every test, so a Chooser set by one test never answers the file dialog in the
    ''' next.
    ''' </summary>
    <TearDown>
    Public Sub NoChooser()
        ClassOpenFile.Chooser = Nothing
    End Sub

    <Test>
    Public Sub EachTabEditPushesUndoThenChangesThePanel()
        Dim page As New HostPage()
        Dim told As New List(Of String)
        ' PropertyChanged passes the edited object's name; told collects these names to check
        ' which object each edit reports.
        AddHandler page.Kernel.PropertyChanged, Sub(name) told.Add(name)
        Using shown As New ShownTab(page.Panel)
            ' Filling the tab records nothing.
            Assert.AreEqual(0, page.Kernel.UndoStack.Count)
            ' Colour 2 starts hidden and becomes visible only after a gradient style is chosen
            ' below.
            Assert.IsFalse(shown.Item(Of UCLibColorCombo)("UcLibBackgroundColor2").Visible)

            shown.Item(Of UCLibColorCombo)("UcLibBackgroundColor1").Couleur = "GlobalColor4"
            Assert.AreEqual("GlobalColor4", page.Panel.m_BackgroundColor1)
            ' The undo entry holds the panel as it was before the edit, so its text still carries
            ' the default colour 1, "ARGB:00FFFFFF", whose alpha is 00.
            StringAssert.Contains("""m_BackgroundColor1"":""ARGB:00FFFFFF""", page.Kernel.UndoStack.Peek().Value.Strings(0))
            ' The single colour edit is expected to send exactly one notification, naming
            ' "panel1".
            Assert.AreEqual({"panel1"}, told)

            ' Setting SelectedIndex raises the combo's change handling just as a user's choice
            ' would, so the style reaches the panel and the visibility of colour 2 is updated.
            shown.Item(Of ComboBox)("cbBodyGradientStyle").SelectedIndex = 3
            Assert.AreEqual(3, page.Panel.m_GradientStyle)
            Assert.IsTrue(shown.Item(Of UCLibColorCombo)("UcLibBackgroundColor2").Visible)
            shown.Item(Of UCLibColorCombo)("UcLibBackgroundColor2").Couleur = "ARGB:FF00FF00"
            Assert.AreEqual("ARGB:FF00FF00", page.Panel.m_BackgroundColor2)

            shown.Item(Of CheckBox)("cbxDocking").Checked = True
            Assert.IsTrue(page.Panel.m_dockingEnabled)
            ' Turning docking on reveals the position picker and the fixed-mode message.
            Assert.IsTrue(shown.Item(Of LMTextPos)("dockingPosition").Visible And shown.Item(Of Label)("FixModeMessageLabel").Visible)
            shown.Item(Of LMTextPos)("dockingPosition").Position = LMTextPos.TextPosition.BottomRight
            ' BottomRight on the picker maps to the panel's POS_BOTTOM_RIGTH; the values are
            ' compared as Integer.
            Assert.AreEqual(CInt(OBJPanel.DockingPosition.POS_BOTTOM_RIGTH), page.Panel.m_dockingPosition)

            shown.Item(Of CheckBox)("cbxExtensible").Checked = True
            ' The extensible option is expected to set both the panel's flag and the object's
            ' IsFullWidth.
            Assert.IsTrue(page.Panel.m_extensibleChecked And page.PanelObject.IsFullWidth)

            Dim image As String = page.MakeImage("bg.png", 8, 8, Color.Red)
            ' The Chooser takes the place of the file dialog in ClassOpenFile.GetImageFile and
            ' returns the made image whatever current path it is given.
            ClassOpenFile.Chooser = Function(current) image
            shown.Item(Of Button)("butFNSelUp").PerformClick()
            Assert.AreEqual(image, page.Panel.m_BodyBGFilename)
            Assert.AreEqual(image, shown.Item(Of LMPathBox)("txtFilename").Text)
            ' The same file again changes nothing.
            shown.Item(Of Button)("butFNSelUp").PerformClick()
            ' Seven entries: colour 1, gradient style, colour 2, docking, docking position,
            ' extensible and the first image each pushed one, and choosing the same file again
            ' pushed none.
            Assert.AreEqual(7, page.Kernel.UndoStack.Count)

            shown.Item(Of Button)("ButDelete").PerformClick()
            Assert.AreEqual("", page.Panel.m_BodyBGFilename)
            Assert.AreEqual(8, page.Kernel.UndoStack.Count)
            ' The delete entry holds the state before the deletion, so its text still names
            ' bg.png.
            StringAssert.Contains("bg.png", page.Kernel.UndoStack.Peek().Value.Strings(0))
        End Using
    End Sub

    <Test>
    Public Sub ImageOfAnotherKindIsRefusedWithTheExtensions()
        Dim page As New HostPage()
        Dim image As String = page.MakeImage("bg.jpg", 8, 8, Color.Red)
        page.Panel.m_BodyBGFilename = image
        Using shown As New ShownTab(page.Panel)
            ClassOpenFile.Chooser = Function(current) IO.Path.Combine(page.Folder, "bg.bmp")
            Dim messages As List(Of String) = MessagesShownBy(Sub() shown.Item(Of Button)("butFNSelUp").PerformClick())
            ' .bmp is not in the listed extensions, so the choice is refused with exactly one
            ' message, built from the two warning labels around the list.
            Assert.AreEqual({shown.Item(Of Label)("labelExtensionWarning").Text & " .jpg, .jpeg, .png, .gif. " & shown.Item(Of Label)("labelExtensionWarning2").Text}, messages)
            ' After the refusal, both the panel and the path box keep the earlier .jpg.
            Assert.AreEqual(image, page.Panel.m_BodyBGFilename)
            Assert.AreEqual(image, shown.Item(Of LMPathBox)("txtFilename").Text)

            ' Cancelled: nothing changes, nothing is recorded.
            ClassOpenFile.Chooser = Function(current) ""
            ' GetImageFile returns "" when the dialog is cancelled; undoSteps is the count to
            ' compare against after the click.
            Dim undoSteps As Integer = page.Kernel.UndoStack.Count
            shown.Item(Of Button)("butFNSelUp").PerformClick()
            Assert.AreEqual(undoSteps, page.Kernel.UndoStack.Count)
        End Using
    End Sub

    <Test>
    Public Sub ReopenedTabShowsTheOtherPanelAndMobileHidesFullWidthAndImage()
        Dim first As New HostPage()
        ' A tab is first shown for another page and closed, so the second tab must show the mobile
        ' panel's own values, not the first panel's.
        Using shown As New ShownTab(first.Panel)
        End Using
        Dim mobile As New HostPage(True)
        mobile.Panel.m_BackgroundColor1 = "GlobalColor2"
        mobile.Panel.m_GradientStyle = 4
        mobile.Panel.m_BodyBGFilename = "bg.png"
        Using shown As New ShownTab(mobile.Panel)
            Assert.AreEqual("GlobalColor2", shown.Item(Of UCLibColorCombo)("UcLibBackgroundColor1").Couleur)
            Assert.AreEqual(4, shown.Item(Of ComboBox)("cbBodyGradientStyle").SelectedIndex)
            Assert.AreEqual("bg.png", shown.Item(Of LMPathBox)("txtFilename").Text)
            ' On a mobile page the full-width option, its notice and label, and the image path box
            ' with its two buttons are all expected to be hidden.
            For Each name As String In {"cbxExtensible", "extensibleNoticeLabel", "Label8", "txtFilename", "butFNSelUp", "ButDelete"}
                Assert.IsFalse(shown.Item(Of Control)(name).Visible, name)
            Next
            ' Loading the panel's existing values into the tab pushes no undo entries.
            Assert.AreEqual(0, mobile.Kernel.UndoStack.Count)
        End Using
    End Sub

    <Test>
    Public Sub GridEditsPaddingAlignmentAndDocking()
        Dim page As New HostPage()
        ' TypeDescriptor returns the descriptors that the grid shows, so the category and
        ' browsable checks see the attributes on the selected object's own type.
        Dim grid As New PropertyGrid() With {.SelectedObject = page.Panel.GetPropertyClass()}
        Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(grid.SelectedObject)
        ' These texts match the table in GlobalizedCategoryAttribute for the keys
        ' CAT_CHILDREN_ALIGNMENT and CAT_ALIGNMENT.
        Assert.AreEqual("Children alignment", properties("Padding_Left").Category)
        Assert.AreEqual("Alignment", properties("DockInParent").Category)
        Assert.IsTrue(properties("IsChildsAlign").IsBrowsable)

        ' Padding writes all four sides at once; Padding_Top below then changes only the top side.
        properties("Padding").SetValue(grid.SelectedObject, 12)
        Assert.AreEqual({12, 12, 12, 12}, {page.PanelObject.padding_left, page.PanelObject.padding_top, page.PanelObject.padding_right, page.PanelObject.padding_bottom})
        properties("Padding_Top").SetValue(grid.SelectedObject, 4)
        Assert.AreEqual(4, page.PanelObject.padding_top)
        ' The name is parsed into LMChildsAlignAttributes without regard to case.
        properties("IsChildsAlign").SetValue(grid.SelectedObject, "LM_CHILDS_RIGHT")
        Assert.AreEqual(LMHypKernelWrp10.LMChildsAlignAttributes.LM_CHILDS_RIGHT, page.PanelObject.IsChildsAlign)
        ' "True" goes through CBool and takes effect only because the panel's object allows
        ' docking in its parent, as CreateTests checks.
        properties("DockInParent").SetValue(grid.SelectedObject, "True")
        Assert.IsTrue(page.PanelObject.DockInParent)
    End Sub

End Class
