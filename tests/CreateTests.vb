Imports LMHypKernelWrp10

Public Class CreateTests

    <Test>
    Public Sub NewPanelHasDesktopAndMobileDefaults()
        ' A bare OBJPanel is expected to start with an empty ObjectName; the name "panel1" checked
        ' below appears only on the panel that HostPage builds.
        Assert.AreEqual("", New OBJPanel().ObjectName)

        Dim desktop As New HostPage()
        Dim w, h As Integer
        ' GetDefaultWH hands back width and height through its two ByRef arguments, and comparing
        ' them as one array checks both values at once.
        desktop.Panel.GetDefaultWH(w, h)
        Assert.AreEqual({480, 480}, {w, h})
        Assert.AreEqual("panel1", desktop.Panel.ObjectName)
        Assert.AreEqual("Panel", desktop.Panel.GetPresetName())
        Assert.AreEqual("Panel {", desktop.Panel.SetPageMarkerTag())
        Assert.AreEqual(LMFloatingAttributes.LM_FLOATING_NO, desktop.PanelObject.floating)
        Assert.AreEqual(LMDisplayAttributes.LM_DISPLAY_BLOCK, desktop.PanelObject.display)
        Assert.AreEqual(480, desktop.PanelObject.min_height)
        Assert.IsFalse(desktop.PanelObject.autoheight)
        Assert.IsFalse(desktop.PanelObject.IsFullWidth)
        ' And (not AndAlso) evaluates all three flags, so the assertion passes only when every one
        ' of them is True.
        Assert.IsTrue(desktop.PanelObject.IsCanBeParent And desktop.PanelObject.IsDockInParentAllowed And desktop.PanelObject.HasAutoHeight)
        Assert.IsTrue(desktop.Panel.SupportsApparition)

        ' The True argument builds the mobile page, whose defaults differ from the desktop's 480 x
        ' 480.
        Dim mobile As New HostPage(True)
        mobile.Panel.GetDefaultWH(w, h)
        Assert.AreEqual({320, 100}, {w, h})
        Assert.AreEqual(LMFloatingAttributes.LM_FLOATING_YES, mobile.PanelObject.floating)
        Assert.AreEqual(100, mobile.PanelObject.min_height)
        Assert.IsTrue(mobile.PanelObject.autoheight)
        Assert.AreEqual(LMChildsAlignAttributes.LM_CHILDS_CENTER, mobile.PanelObject.IsChildsAlign)
        ' The array order is margin top, margin bottom, margin left.
        Assert.AreEqual({3, 3, 0}, {mobile.PanelObject.margin_top, mobile.PanelObject.margin_bottom, mobile.PanelObject.margin_left})
        Assert.IsTrue(mobile.PanelObject.IsFullWidth And mobile.PanelObject.NeedContentAlignmentToolbar And mobile.PanelObject.NeedPaddingToolbar)
    End Sub

End Class
