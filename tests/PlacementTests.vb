Imports KernelManageObject
Imports LMHypKernelWrp10

''' <summary>J8 docking placement, J9 parent change, J12 the host's tabs and anchors.</summary>
Public Class PlacementTests

    <Test>
    Public Sub DockedPanelIsPlacedAgainstThePage()
        Dim page As New HostPage()
        ' The page is 1000 by 800, so a 200 by 100 panel is centred at ((1000-200)/2, (800-100)/2)
        ' = (400, 350), and it sits at the right or bottom edge at x = 800 or y = 700.
        page.PanelObject.w = 200
        page.PanelObject.h = 100
        Dim told As New List(Of String)
        AddHandler page.Kernel.PropertyChanged, Sub(name) told.Add("property " & name)
        AddHandler page.Kernel.SizeChanged, Sub(name) told.Add("size " & name)
        Dim expected As New Dictionary(Of OBJPanel.DockingPosition, Point) From {
            {OBJPanel.DockingPosition.POS_CENTER_CENTER, New Point(400, 350)},
            {OBJPanel.DockingPosition.POS_CENTER_LEFT, New Point(0, 350)},
            {OBJPanel.DockingPosition.POS_TOP_CENTER, New Point(400, 0)},
            {OBJPanel.DockingPosition.POS_CENTER_RIGHT, New Point(800, 350)},
            {OBJPanel.DockingPosition.POS_BOTTOM_CENTER, New Point(400, 700)},
            {OBJPanel.DockingPosition.POS_TOP_LEFT, New Point(0, 0)},
            {OBJPanel.DockingPosition.POS_TOP_RIGHT, New Point(800, 0)},
            {OBJPanel.DockingPosition.POS_BOTTOM_LEFT, New Point(0, 700)},
            {OBJPanel.DockingPosition.POS_BOTTOM_RIGTH, New Point(800, 700)}}
        For Each position In expected
            page.Panel.m_dockingPosition = position.Key
            ' Setting the position to -1 first means a stale position from the previous round
            ' cannot pass the check.
            page.PanelObject.x = -1
            page.PanelObject.y = -1
            page.Panel.ReflectDockingPosition()
            Assert.AreEqual(position.Value, New Point(page.PanelObject.x, page.PanelObject.y), position.Key.ToString())
        Next
        ' The first two notifications are expected to be a property change and then a size change,
        ' both naming panel1.
        Assert.AreEqual({"property panel1", "size panel1"}, told.Take(2).ToArray())

        ' Without a page object the panel stays where it is.
        page.Kernel.Objects.Remove("page")
        ' With no object named page to measure against, the panel keeps the position of the last
        ' entry placed, the bottom-right one at (800, 700).
        page.Panel.ReflectDockingPosition()
        Assert.AreEqual(New Point(800, 700), New Point(page.PanelObject.x, page.PanelObject.y))
    End Sub

    <Test>
    Public Sub FullWidthFollowsTheParent()
        Dim page As New HostPage()
        ' The zone is a child of the page, so it gives the panel a parent that is not the page.
        Dim box As CLMObjectClass = page.Kernel.CreateObject("box", "LMZone.dll", page.Page)
        page.Panel.m_extensibleChecked = True
        Assert.IsTrue(page.Panel.IsParentThePage())
        Using shown As New ShownTab(page.Panel)
            Dim fullWidth As CheckBox = shown.Item(Of CheckBox)("cbxExtensible")
            Dim notice As Label = shown.Item(Of Label)("extensibleNoticeLabel")
            Assert.IsTrue(fullWidth.Enabled And fullWidth.Checked)
            Assert.IsFalse(notice.Visible)

            ' Moving the panel into the zone unchecks and disables full width, in the settings and
            ' in the shown tab, and shows the notice.
            page.Kernel.MoveObject(page.PanelObject, box)
            Assert.IsFalse(page.Panel.IsParentThePage())
            Assert.IsFalse(page.Panel.m_extensibleChecked Or page.Panel.m_extensibleEnabled)
            Assert.IsFalse(fullWidth.Enabled Or fullWidth.Checked)
            Assert.IsTrue(notice.Visible)

            ' Back on the page, the option is enabled again and the notice is hidden.
            page.Kernel.MoveObject(page.PanelObject, page.Page)
            Assert.IsTrue(page.Panel.m_extensibleEnabled And fullWidth.Enabled)
            Assert.IsFalse(notice.Visible)
        End Using
        ' The page is known by its dllname, in any case; no parent is no page.
        page.Page.dllname = "lmpage.dll"
        ' The dllname is compared without regard to case.
        Assert.IsTrue(page.Panel.IsParentThePage())
        page.Kernel.MoveObject(page.PanelObject, Nothing)
        Assert.IsFalse(page.Panel.IsParentThePage())
    End Sub

    <Test>
    Public Sub HostTabsAreSetUpAndAnchorsAreTheDefaults()
        Dim page As New HostPage()
        ' The tab starts hidden, so the assert further down shows that setting the options makes
        ' it visible.
        Dim options As New CLMHostTab() With {.Visible = False}
        page.Panel.SetTabOptions(options)
        Assert.AreEqual({"Object: panel1", "Preset: Panel"}, options.Given.Items.Cast(Of String)().ToArray())
        Assert.IsTrue(options.Visible)

        Dim actions As New CLMHostTab()
        page.Panel.SetTabActions(actions)
        CollectionAssert.Contains(actions.Given.Items, "Event onmouseover: Mouse over")

        Dim rollOver As New CLMHostTab()
        page.Panel.SetTabRollOver(rollOver)
        ' The roll-over tab names the object but gives an empty preset.
        Assert.AreEqual({"Object: panel1", "Preset: "}, rollOver.Given.Items.Cast(Of String)().ToArray())

        Dim link As New CLMHostTab()
        Assert.AreSame(link, page.Panel.GetTabLink(link))

        Dim position As New CLMHostTab()
        page.Panel.SetTabPosition(position)
        ' All nine docking positions are listed as allowed.
        CollectionAssert.Contains(position.Given.Items, "Allowed: " & String.Join(", ", Enumerable.Repeat("True", 9)))

        Dim flags(5) As Boolean
        ' The array holds six flags, indexes 0 to 5, filled by reference in the order of the
        ' call's arguments.
        page.Panel.GetAnchorFlags(flags(0), flags(1), flags(2), flags(3), flags(4), flags(5))
        Assert.AreEqual({True, False, True, True, False, False}, flags)
    End Sub

End Class
