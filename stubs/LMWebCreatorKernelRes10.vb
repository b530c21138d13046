' Stand-in for the host program's shared resources library (the real host is not to be had): the
' property-grid base that stores in the object wrapper, the localized category, the colour picker,
' the name box and the file chooser that the host's tabs use.
Imports System.ComponentModel
Imports LMHypKernelWrp10

Namespace LMWebCreatorKernelRes10

    ''' <summary>The host's constants; plug-ins import it.</summary>
    Public NotInheritable Class KernelConst
    End Class

    ''' <summary>The grid's properties read and write the object wrapper; a negative padding is refused.</summary>
    Public Class ClassBasePropertiesObject
        Private m_object As CLMObject

        Public Sub SetObjectBase(ByVal obj As CLMObject)
            m_object = obj
        End Sub

        ''' <summary>All four sides at once; -1 while they differ.</summary>
        <Browsable(False)>
        Public Overridable Property Padding As Integer
            Get
                If m_object.padding_left = m_object.padding_top AndAlso m_object.padding_left = m_object.padding_right AndAlso m_object.padding_left = m_object.padding_bottom Then Return m_object.padding_left
                Return -1
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then Return
                m_object.padding_left = value
                m_object.padding_top = value
                m_object.padding_right = value
                m_object.padding_bottom = value
            End Set
        End Property

        <Browsable(False)>
        Public Overridable Property Padding_Left As Integer
            Get
                Return m_object.padding_left
            End Get
            Set(ByVal value As Integer)
                If value >= 0 Then m_object.padding_left = value
            End Set
        End Property

        <Browsable(False)>
        Public Overridable Property Padding_Top As Integer
            Get
                Return m_object.padding_top
            End Get
            Set(ByVal value As Integer)
                If value >= 0 Then m_object.padding_top = value
            End Set
        End Property

        <Browsable(False)>
        Public Overridable Property Padding_Right As Integer
            Get
                Return m_object.padding_right
            End Get
            Set(ByVal value As Integer)
                If value >= 0 Then m_object.padding_right = value
            End Set
        End Property

        <Browsable(False)>
        Public Overridable Property Padding_Bottom As Integer
            Get
                Return m_object.padding_bottom
            End Get
            Set(ByVal value As Integer)
                If value >= 0 Then m_object.padding_bottom = value
            End Set
        End Property

        ''' <summary>A name of LMChildsAlignAttributes.</summary>
        <Browsable(False)>
        Public Overridable Property IsChildsAlign As String
            Get
                Return m_object.IsChildsAlign.ToString()
            End Get
            Set(ByVal value As String)
                m_object.IsChildsAlign = CType([Enum].Parse(GetType(LMChildsAlignAttributes), value, True), LMChildsAlignAttributes)
            End Set
        End Property

        ''' <summary>"True" or "False"; only where the object allows docking in its parent.</summary>
        <Browsable(False)>
        Public Overridable Property DockInParent As String
            Get
                Return m_object.DockInParent.ToString()
            End Get
            Set(ByVal value As String)
                If m_object.IsDockInParentAllowed Then m_object.DockInParent = CBool(value)
            End Set
        End Property
    End Class

    ''' <summary>A category named by a key of the host's resources.</summary>
    Public Class GlobalizedCategoryAttribute
        Inherits CategoryAttribute
        Private Shared ReadOnly s_categories As New Dictionary(Of String, String) From {
            {"CAT_CHILDREN_ALIGNMENT", "Children alignment"},
            {"CAT_ALIGNMENT", "Alignment"}}

        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub

        Protected Overrides Function GetLocalizedString(ByVal value As String) As String
            Dim text As String = Nothing
            If s_categories.TryGetValue(value, text) Then Return text
            Return value
        End Function
    End Class

    ''' <summary>
    ''' Picks a colour: a palette name from the list, or any colour from the dialog, held in Couleur
    ''' as "ARGB:AARRGGBB" or the name. Setting Couleur raises SettingChanged.
    ''' </summary>
    Public Class UCLibColorCombo
        Inherits UserControl
        Public Event SettingChanged()
        Private WithEvents m_combo As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 110}
        Private WithEvents m_button As New Button() With {.Text = "...", .Width = 28}
        Private m_couleur As String = ""
        Private m_noPalette As Boolean

        Public Sub New()
            Controls.Add(m_combo)
            Controls.Add(m_button)
            NoPalette = False
            ComboOffsetX = 0
        End Sub

        Public Property CheckBoxTrans As Boolean
        Public Property HideTrans As Boolean
        Public Property LabelOffsetX As Integer

        Public Property ComboOffsetX As Integer
            Get
                Return m_combo.Left
            End Get
            Set(ByVal value As Integer)
                m_combo.Left = value
                m_button.Left = value + m_combo.Width + 2
            End Set
        End Property

        ''' <summary>Without the palette the list holds only the colour itself.</summary>
        Public Property NoPalette As Boolean
            Get
                Return m_noPalette
            End Get
            Set(ByVal value As Boolean)
                m_noPalette = value
                m_combo.Items.Clear()
                If Not value Then m_combo.Items.AddRange(CLMKernel.Palette.Keys.ToArray())
            End Set
        End Property

        Public Property Couleur As String
            Get
                Return m_couleur
            End Get
            Set(ByVal value As String)
                m_couleur = value
                If Not m_combo.Items.Contains(value) Then m_combo.Items.Add(value)
                m_combo.SelectedItem = value
                RaiseEvent SettingChanged()
            End Set
        End Property

        Private Sub m_combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_combo.SelectedIndexChanged
            If m_combo.SelectedItem IsNot Nothing AndAlso CStr(m_combo.SelectedItem) <> m_couleur Then Couleur = CStr(m_combo.SelectedItem)
        End Sub

        Private Sub m_button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_button.Click
            Using dialog As New ColorDialog()
                If dialog.ShowDialog(Me) = DialogResult.OK Then Couleur = "ARGB:" & dialog.Color.ToArgb().ToString("X8")
            End Using
        End Sub
    End Class

    ''' <summary>The host's name and alternative text box: nothing of it is used by the panel.</summary>
    Public Class UCManageNameAndAlt
        Inherits UserControl
    End Class

    Public Class ClassOpenFile
        ''' <summary>Answers in the user's place when set (a test's own call); else the dialog asks.</summary>
        Public Shared Chooser As Func(Of String, String)

        ''' <summary>The image file chosen, "" when cancelled.</summary>
        Public Shared Function GetImageFile(ByVal owner As Control, ByVal current As String, ByVal images As Boolean) As String
            If Chooser IsNot Nothing Then Return Chooser(current)
            Using dialog As New OpenFileDialog()
                If images Then dialog.Filter = "Images|*.jpg;*.jpeg;*.png;*.gif;*.bmp|All|*.*"
                dialog.FileName = current
                If dialog.ShowDialog(owner) = DialogResult.OK Then Return dialog.FileName
            End Using
            Return ""
        End Function
    End Class

End Namespace
