' Stand-in for the host program's base of object plug-ins (the real host is not to be had): what
' the host calls on a plug-in object, the plain part that the base does itself, the CSS helpers
' that plug-ins share, and the host's own property tabs, which show what they were given.
Imports System.Runtime.CompilerServices
Imports LMHypKernelWrp10

Namespace KernelManageObject

    Public MustInherit Class CLMManageObject
        ''' <summary>The CLMObject wrapper that the host hands to Init.</summary>
        Public m_privateobjectwrp As Object
        ''' <summary>The property tabs built so far, one for each dllname, shared by all objects.</summary>
        Protected Shared m_tabelems As New Dictionary(Of String, Object)
        Public Property SupportsApparition As Boolean
        ''' <summary>The image extensions that a page may use.</summary>
        Public ReadOnly validExtensions As New List(Of String) From {".jpg", ".jpeg", ".png", ".gif"}

        Public MustOverride Sub Init(ByVal objet As Object)
        Public MustOverride ReadOnly Property ObjectName As String
        Public MustOverride Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Public MustOverride Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Public MustOverride Function SetPageMarkerTag() As String
        Public MustOverride Sub PreSave()
        Public MustOverride Sub Draw(ByVal graf As Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        Public MustOverride Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Integer, ByVal hi As Integer)
        Public MustOverride Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
        Public MustOverride Function ExportHTMLLayoutObjectNext(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameEnd As String, ByRef tab As Integer) As Boolean
        Public MustOverride Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        Public MustOverride Function GetPresetName() As String
        Public MustOverride Function GetPropertyClass() As Object
        Public MustOverride Sub CopyFrom(ByVal obj As CLMManageObject)
        Public MustOverride Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        Public MustOverride Sub ShowTabElement(ByVal tab As TabPage)
        Public MustOverride Sub SetTabOptions(ByVal tab As Object)
        Public MustOverride Sub SetTabActions(ByVal tab As Object)
        Public MustOverride Sub SetTabRollOver(ByVal tab As Object)
        Public MustOverride Function GetTabLink(ByVal tab As Object) As Object
        Public MustOverride Sub SetTabPosition(ByVal tab As Object)
        Public MustOverride Sub ViewScrollNotify(ByVal x As Integer, ByVal y As Integer)
        Public MustOverride Sub OnParentChanged()

        Private ReadOnly Property Wrapper As CLMObject
            Get
                Return CType(m_privateobjectwrp, CLMObject)
            End Get
        End Property

        ''' <summary>The base writes the rule as the host built it, then the frame's rule if any.</summary>
        Public Overridable Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean,
                ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
            fio.WriteString(strCSSObj)
            If strCSSFrame <> "" Then fio.WriteString(strCSSFrame)
            Return True
        End Function

        ''' <summary>By default an object moves with the page's top left corner.</summary>
        Public Overridable Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
            bMove = True
            bForceProportional = False
            bLeft = True
            bTop = True
            bRight = False
            bBottom = False
        End Sub

        ''' <summary>The host's public entry: a JSON property bag applied to the object.</summary>
        Public Sub ApplyPropertyBag(ByVal json As String)
            Dim data As LitJson.JsonData = LitJson.JsonMapper.ToObject(json)
            ApplyPropertyBagToObject(data)
        End Sub

        ''' <summary>The keys that every object shares: none in this stand-in.</summary>
        Protected Overridable Sub ApplyPropertyBagToObject(ByRef jsonDataContent As LitJson.JsonData)
        End Sub

        Public Sub SetIsFullWidth(ByVal kernel As CLMKernel, ByVal fullWidth As Boolean)
            Wrapper.IsFullWidth = fullWidth
            kernel.ReflectSizeChange(Wrapper.objectname)
        End Sub

        Public Sub GetPadding(ByRef left As Integer, ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer)
            left = Wrapper.padding_left
            top = Wrapper.padding_top
            right = Wrapper.padding_right
            bottom = Wrapper.padding_bottom
        End Sub

        Public Sub GetMargin(ByRef left As Integer, ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer)
            left = Wrapper.margin_left
            top = Wrapper.margin_top
            right = Wrapper.margin_right
            bottom = Wrapper.margin_bottom
        End Sub

        Public Function GetPaddingCSSString() As String
            Return "padding-left:" & Wrapper.padding_left & "px;padding-top:" & Wrapper.padding_top & "px;padding-right:" & Wrapper.padding_right & "px;padding-bottom:" & Wrapper.padding_bottom & "px;"
        End Function

#Region "CSS rules"
        ''' <summary>Finds the braces of the rule of a selector, Nothing for the first rule.</summary>
        Private Shared Function FindRule(ByVal css As String, ByVal selector As String, ByRef openAt As Integer, ByRef closeAt As Integer) As Boolean
            Dim start As Integer = If(selector Is Nothing, 0, css.IndexOf(selector))
            If start < 0 Then Return False
            openAt = css.IndexOf("{", start)
            closeAt = If(openAt < 0, -1, css.IndexOf("}", openAt))
            Return closeAt > 0
        End Function

        Private Shared Function GetDeclarations(ByVal css As String, ByVal openAt As Integer, ByVal closeAt As Integer) As List(Of KeyValuePair(Of String, String))
            Dim declarations As New List(Of KeyValuePair(Of String, String))
            For Each part As String In css.Substring(openAt + 1, closeAt - openAt - 1).Split(";"c)
                Dim colon As Integer = part.IndexOf(":")
                If colon > 0 Then declarations.Add(New KeyValuePair(Of String, String)(part.Substring(0, colon).Trim(), part.Substring(colon + 1).Trim()))
            Next
            Return declarations
        End Function

        ''' <summary>The value of one exact property in the first rule; Nothing when it is absent.</summary>
        Public Function getCSSValFromStrCSSObj(ByVal strCSSObj As String, ByVal name As String) As String
            Dim openAt, closeAt As Integer
            If Not FindRule(strCSSObj, Nothing, openAt, closeAt) Then Return Nothing
            For Each declaration In GetDeclarations(strCSSObj, openAt, closeAt)
                If declaration.Key = name Then Return declaration.Value
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets each property of the rule of the selector (Nothing: the first rule) in its place,
        ''' adds it at the end, or with a Nothing value removes it.
        ''' </summary>
        Public Function updateStrCSSObj(ByVal strCSSObj As String, ByVal values As Dictionary(Of String, String), ByVal selector As String) As String
            Dim openAt, closeAt As Integer
            If Not FindRule(strCSSObj, selector, openAt, closeAt) Then Return strCSSObj
            Dim declarations As List(Of KeyValuePair(Of String, String)) = GetDeclarations(strCSSObj, openAt, closeAt)
            For Each value In values
                Dim name As String = value.Key
                Dim at As Integer = declarations.FindIndex(Function(d) d.Key = name)
                declarations.RemoveAll(Function(d) d.Key = name)
                If value.Value IsNot Nothing Then declarations.Insert(If(at < 0, declarations.Count, at), value)
            Next
            Return strCSSObj.Substring(0, openAt + 1) & String.Concat(declarations.Select(Function(d) d.Key & ":" & d.Value & ";")) & strCSSObj.Substring(closeAt)
        End Function
#End Region
    End Class

    Public Module JsonDataExtensions
        ''' <summary>LitJson names it ContainsKey.</summary>
        <Extension()>
        Public Function Contains(ByVal data As LitJson.JsonData, ByVal key As String) As Boolean
            Return data.ContainsKey(key)
        End Function
    End Module

    ''' <summary>One of the host's own tabs (options, actions, roll-over, link, position).</summary>
    Public Class CLMHostTab
        Inherits UserControl
        Public ReadOnly Given As New ListBox() With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(Given)
        End Sub

        Public Sub Init(ByVal obj As CLMObject, ByVal preset As String)
            Given.Items.Add("Object: " & obj.objectname)
            Given.Items.Add("Preset: " & preset)
        End Sub

        Public Sub Init(ByVal obj As CLMObject, ByVal preset As String, ByVal withLinks As Boolean, ByVal withEffects As Boolean, ByVal eventsname() As String, ByVal eventsdescription() As String)
            Init(obj, preset)
            For i As Integer = 0 To eventsname.Length - 1
                Given.Items.Add("Event " & eventsname(i) & ": " & eventsdescription(i))
            Next
        End Sub

        Public Sub InitTP(ByVal obj As CLMObject, ByVal ParamArray allowed() As Boolean)
            Given.Items.Add("Object: " & obj.objectname)
            Given.Items.Add("Allowed: " & String.Join(", ", allowed))
        End Sub
    End Class

End Namespace
