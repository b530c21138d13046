' Exposes a panel's layout settings to a property grid. Each inherited padding, child-alignment
' and docking property is overridden only so its attributes can make it browsable and place it
' under a localized category. Every getter and setter passes straight through to the base class,
' so storage and any validation stay there. The constructor must run before any property is read,
' since it binds the base class to the object being edited.
Imports LMWebCreatorKernelRes10
Imports LMWebCreatorKernelRes10.KernelConst


Public Class PanelPropertyClass
    Inherits ClassBasePropertiesObject

    Dim m_panel As OBJPanel = Nothing


    ''' <summary>
    ''' Binds the base property object to objet through SetObjectBase, then keeps manobjet as the
    ''' panel reference.
    ''' </summary>
    Sub New(objet As LMHypKernelWrp10.CLMObject, manobjet As KernelManageObject.CLMManageObject)
        SetObjectBase(objet)
        m_panel = manobjet

    End Sub

#Region "Children Alignement  --------------------------------------------------"

    ''' <summary>
    ''' The override leaves the behaviour unchanged; it exists so the attributes can move Padding
    ''' into the children-alignment category and show it in the grid.
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), _
     System.ComponentModel.Browsable(True)> _
    Overrides Property Padding() As Integer
        Get
            Return MyBase.Padding()
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding = value
        End Set

    End Property

    ''' <summary>
    ''' Accède à la propriété Padding_Left
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), _
     System.ComponentModel.Browsable(True)> _
    Overrides Property Padding_Left() As Integer
        Get
            ' The per-side padding properties below follow the same pattern: their values come
            ' only from the base class, and this class adds no range check of its own.
            Return MyBase.Padding_Left()
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding_Left = value
        End Set

    End Property


    ''' <summary>
    ''' Accède à la propriété Padding_Top
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), _
     System.ComponentModel.Browsable(True)> _
    Overrides Property Padding_Top() As Integer
        Get
            Return MyBase.Padding_Top()
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding_Top = value
        End Set

    End Property


    ''' <summary>
    ''' Accède à la propriété Padding_Right
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), _
     System.ComponentModel.Browsable(True)> _
    Overrides Property Padding_Right() As Integer
        Get
            Return MyBase.Padding_Right()
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding_Right = value
        End Set

    End Property

    ''' <summary>
    ''' Accède à la propriété Padding_Bottom
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), _
     System.ComponentModel.Browsable(True)> _
    Overrides Property Padding_Bottom() As Integer
        Get
            Return MyBase.Padding_Bottom()
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding_Bottom = value
        End Set

    End Property


    ''' <summary>
    ''' Accède à la propriété IsChildsAlign
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), _
     System.ComponentModel.Browsable(True)> _
    Overrides Property IsChildsAlign() As String
        Get
            ' The value is a String, so which text values count as valid is decided by the base
            ' class, not here.
            Return MyBase.IsChildsAlign()
        End Get
        Set(ByVal value As String)
            MyBase.IsChildsAlign = value
        End Set

    End Property

#End Region

#Region "Alignment  ------------------------------------------------------------"
    ''' <summary>
    ''' Valeur affectée au DockInParent : Nulle lorsque l'objet n'est pas centré ou couvrant.
    ''' </summary>

    <System.ComponentModel.Browsable(True), _
    GlobalizedCategoryAttribute("CAT_ALIGNMENT")> _
    Overrides Property DockInParent() As String
        Get
            Return MyBase.DockInParent()
        End Get
        Set(ByVal value As String)
            ' The assignment writes straight to the base DockInParent; this class does not
            ' interpret or adjust the string.
            MyBase.DockInParent = value
        End Set

    End Property

#End Region


End Class
