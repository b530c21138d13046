' Binds a property tab's controls to one OBJPanel. Init gets the kernel from the wrapped object
' and copies the panel's colours, gradient style, docking settings, extensible flag and background
' filename into the controls. Each edit handler pushes an undo step, writes the control's value
' back to the panel and asks the kernel to reflect the change by object name. Most handlers return
' early until Init sets m_blnInitDone, so control events raised while the controls are being
' filled do not write back. Reset clears that flag, rebinds to another panel and object, and runs
' Init again.
Imports LMWebCreatorKernelRes10
Partial Public Class TabPanel
    Public m_objwrp As LMHypKernelWrp10.CLMObject
    ''' <summary>
    ''' Declared WithEvents so the panel's OnParentChange event reaches m_panel_OnParentChange.
    ''' </summary>
    Public WithEvents m_panel As OBJPanel
    Public m_kernel As LMHypKernelWrp10.CLMKernel
    Public lang As String
    Public slang As String
    Private OpenFile As LMWebCreatorKernelRes10.ClassOpenFile
    ''' <summary>
    ''' False until FillPanelTab has finished; the change handlers check it before touching the
    ''' panel or the undo stack.
    ''' </summary>
    Private m_blnInitDone As Boolean

    Public Sub New(ByVal objmanage As OBJPanel, ByVal obj As LMHypKernelWrp10.CLMObject)
        InitializeComponent()
        m_panel = objmanage
        Me.m_objwrp = obj
    End Sub

    ''' <summary>
    ''' Refills the tab from the panel. The init flag is set last, once the controls hold the
    ''' panel's values.
    ''' </summary>
    Public Sub Init()
        ' m_kernel must be filled before FillPanelTab, which calls isjQueryMobileVersion on it.
        Me.m_objwrp.GetKernel(m_kernel)
        FillPanelTab()
        m_blnInitDone = True
    End Sub

    Public Sub Reset(ByVal objmanage As OBJPanel, ByVal obj As LMHypKernelWrp10.CLMObject)
        ' Cleared first so that control events raised while refilling from the new panel are
        ' ignored.
        m_blnInitDone = False
        m_panel = objmanage
        Me.m_objwrp = obj
        Me.Init()
    End Sub


    Private Sub setGradientVisibility()

        ' Gradient style 0 uses only the first colour, so the second colour picker is hidden; any
        ' other index shows it.
        If m_panel.m_GradientStyle = 0 Then
            UcLibBackgroundColor2.Visible = False
        Else
            UcLibBackgroundColor2.Visible = True
        End If

    End Sub

    Private Sub setDockingVisibility()

        dockingPosition.Visible = m_panel.m_dockingEnabled
        FixModeMessageLabel.Visible = m_panel.m_dockingEnabled

    End Sub

    Private Sub FillPanelTab()



        UcLibBackgroundColor1.Couleur = m_panel.m_BackgroundColor1

        PanelGradient.Visible = True
        UcLibBackgroundColor2.Couleur = m_panel.m_BackgroundColor2
        ' The stored style is used directly as the combo box index, so it must lie within the
        ' combo's item range.
        cbBodyGradientStyle.SelectedIndex = m_panel.m_GradientStyle
        setGradientVisibility()

        cbxDocking.Checked = m_panel.m_dockingEnabled
        dockingPosition.Position = m_panel.m_dockingPosition
        setDockingVisibility()

        ' In jQuery Mobile mode the extensible option and the background-file controls are hidden.
        ' Otherwise the option can be changed only when IsParentThePage is true, and the notice
        ' label is shown when it cannot.
        If (m_kernel.isjQueryMobileVersion()) Then
            cbxExtensible.Checked = False
            cbxExtensible.Enabled = False
            cbxExtensible.Visible = False
            extensibleNoticeLabel.Visible = False
            Label8.Visible = False
            txtFilename.Visible = False
            butFNSelUp.Visible = False
            ButDelete.Visible = False
        Else
            cbxExtensible.Checked = m_panel.m_extensibleChecked
            cbxExtensible.Enabled = m_panel.IsParentThePage()
            extensibleNoticeLabel.Visible = (cbxExtensible.Enabled <> True)
        End If
        ' Set in both branches, even when the filename box is hidden.
        txtFilename.Text = m_panel.m_BodyBGFilename

    End Sub

    Private Sub UcLibBackgroundColor1_SettingChanged() Handles UcLibBackgroundColor1.SettingChanged
        If (m_blnInitDone = False) Then Return
        ' The undo snapshot is taken before the panel field changes, so undoing restores the
        ' earlier value.
        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)
        m_panel.m_BackgroundColor1 = (UcLibBackgroundColor1.Couleur)
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
    End Sub

    Private Sub UcLibBackgroundColor2_SettingChanged() Handles UcLibBackgroundColor2.SettingChanged
        If (m_blnInitDone = False) Then Return
        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)
        m_panel.m_BackgroundColor2 = (UcLibBackgroundColor2.Couleur)
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
    End Sub

    Private Sub cbBodyGradientStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBodyGradientStyle.SelectedIndexChanged
        If (m_blnInitDone = False) Then Return
        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)
        m_panel.m_GradientStyle = cbBodyGradientStyle.SelectedIndex
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
        ' Refreshed after the write-back so the second colour's visibility follows the newly
        ' stored style.
        setGradientVisibility()
    End Sub

    Private Sub dockingPosition_PositionChanged() Handles dockingPosition.PositionChanged
        If (m_blnInitDone = False) Then Return
        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)
        m_panel.m_dockingPosition = dockingPosition.Position
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
    End Sub

    Private Sub cbxDocking_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxDocking.CheckedChanged
        If (m_blnInitDone = False) Then Return
        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)
        m_panel.m_dockingEnabled = (cbxDocking.Checked = True)
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
        setDockingVisibility()
    End Sub

    Private Sub cbxExtensible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxExtensible.CheckedChanged
        If (m_blnInitDone = False) Then Return
        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)
        m_panel.m_extensibleChecked = (cbxExtensible.Checked = True)
        ' The full-width setting is passed the kernel along with the new checkbox state.
        m_panel.SetIsFullWidth(m_kernel, cbxExtensible.Checked)
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
    End Sub

    Private Sub m_panel_OnParentChange() Handles m_panel.OnParentChange
        If (m_blnInitDone = False) Then Return
        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)

        ' TryCast gives Nothing when the wrapped object is not an OBJPanel. In that case the
        ' enabled state comes from m_panel and the box is unchecked; otherwise both values come
        ' from the cast object.
        Dim panelObject As OBJPanel = TryCast(Me.m_objwrp, OBJPanel)

        If (m_kernel.isjQueryMobileVersion()) Then
            extensibleNoticeLabel.Visible = False
            cbxExtensible.Enabled = False
            cbxExtensible.Visible = False
            ' If this changes the box's state, cbxExtensible_CheckedChanged runs as well and, with
            ' init done, writes the value to the panel.
            cbxExtensible.Checked = False
        ElseIf (panelObject Is Nothing) Then
            extensibleNoticeLabel.Visible = (Me.m_panel.m_extensibleEnabled = False)
            cbxExtensible.Enabled = Me.m_panel.m_extensibleEnabled
            cbxExtensible.Checked = False
        Else
            extensibleNoticeLabel.Visible = (panelObject.m_extensibleEnabled = False)
            cbxExtensible.Enabled = panelObject.m_extensibleEnabled
            cbxExtensible.Checked = panelObject.m_extensibleChecked
        End If
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
    End Sub


    Private Sub butFNSelUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFNSelUp.Click
        Dim selectedFile As String
        Dim previousFilename As String = ""

        ' An empty result, or the same name already shown, ends the handler before any undo step
        ' is pushed.
        selectedFile = OpenFile.GetImageFile(Me, Me.txtFilename.Text, True)
        If (selectedFile = "") Then Return
        If (selectedFile = Me.txtFilename.Text) Then Return

        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)


        Me.txtFilename.Text = selectedFile

        previousFilename = m_panel.m_BodyBGFilename

        ' The new name is stored first so GetImageFilenameForHTML can check it. A Nothing result
        ' restores the previous name and shows the valid extensions between the two warning texts.
        m_panel.m_BodyBGFilename = txtFilename.Text
        If (m_panel.GetImageFilenameForHTML() Is Nothing) Then
            m_panel.m_BodyBGFilename = previousFilename
            txtFilename.Text = previousFilename
            Dim extensions As String = labelExtensionWarning.Text & " " & String.Join(", ", m_panel.validExtensions) & ". " & labelExtensionWarning2.Text
            MsgBox(extensions)
        End If

        ' Runs whether the file was accepted or restored.
        UpdatePreview()

    End Sub

    Private Sub ButDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelete.Click
        ' This handler has no init check. It pushes an undo step, then clears both the text box
        ' and the panel's filename.
        m_kernel.PushUndoModifyObject(Me.m_objwrp, False)
        txtFilename.Text = ""
        m_panel.m_BodyBGFilename = ""
        UpdatePreview()
    End Sub

    Private Sub UpdatePreview()
        ' The kernel is told to reflect changes only after Init has completed.
        If (m_blnInitDone = False) Then Return
        m_kernel.ReflectPropertyChange((Me.m_objwrp.objectname))
    End Sub

End Class
