' Stand-in for the host program's kernel wrapper (the real host is not to be had): the kernel that
' holds the page's objects, paths, palette and undo stack, the object wrapper handed to a plug-in,
' its link branches, and the host's own page save, load and export sequences.
Imports System.IO
Imports KernelManageObject

Namespace LMHypKernelWrp10

    Public Enum LMFloatingAttributes
        LM_FLOATING_NO = 0
        LM_FLOATING_YES = 1
    End Enum

    Public Enum LMDisplayAttributes
        LM_DISPLAY_BLOCK
    End Enum

    Public Enum LMChildsAlignAttributes
        LM_CHILDS_NONE
        LM_CHILDS_LEFT
        LM_CHILDS_CENTER
        LM_CHILDS_RIGHT
    End Enum

    ''' <summary>The object wrapper as a plug-in sees it.</summary>
    Public Interface CLMObject
        Sub GetKernel(ByRef kernel As CLMKernel)
        Property objectname As String
        Property dllname As String
        Property x As Integer
        Property y As Integer
        Property w As Integer
        Property h As Integer
        ReadOnly Property YRelativeToPage As Integer
        Property floating As LMFloatingAttributes
        Property display As LMDisplayAttributes
        Property autoheight As Boolean
        Property min_height As Integer
        Property IsCanBeParent As Boolean
        Property IsDockInParentAllowed As Boolean
        Property HasAutoHeight As Boolean
        Property IsChildsAlign As LMChildsAlignAttributes
        Property DockInParent As Boolean
        Property IsFullWidth As Boolean
        Property NeedContentAlignmentToolbar As Boolean
        Property NeedPaddingToolbar As Boolean
        Property margin_left As Integer
        Property margin_top As Integer
        Property margin_right As Integer
        Property margin_bottom As Integer
        Property padding_left As Integer
        Property padding_top As Integer
        Property padding_right As Integer
        Property padding_bottom As Integer
        Property IsInitialyVisible As Boolean
        Property DelayApp As Integer
        ReadOnly Property ChildCount As Integer
        Function GetParentObject() As Object
        Sub GetBranch(ByVal index As Integer, ByRef branch As CLMBranch)
        Sub GetEventsName(ByRef names() As String)
        Sub GetEventsDescription(ByRef descriptions() As String)
    End Interface

    Public Class CLMObjectClass
        Implements CLMObject
        Private ReadOnly m_kernel As CLMKernel
        ''' <summary>The containing object; Nothing for the page.</summary>
        Public Parent As CLMObjectClass
        ''' <summary>The plug-in object that manages this one, when a plug-in does.</summary>
        Public ManageObject As CLMManageObject
        Public ReadOnly Branches As New List(Of CLMBranch)
        Public EventsName() As String = {"onclick", "onmouseover", "onmouseout"}
        Public EventsDescription() As String = {"Click", "Mouse over", "Mouse out"}

        Public Sub New(ByVal kernel As CLMKernel, ByVal name As String, ByVal dll As String)
            m_kernel = kernel
            objectname = name
            dllname = dll
        End Sub

        Public Sub GetKernel(ByRef kernel As CLMKernel) Implements CLMObject.GetKernel
            kernel = m_kernel
        End Sub
        Public Property objectname As String Implements CLMObject.objectname
        Public Property dllname As String Implements CLMObject.dllname
        Public Property x As Integer Implements CLMObject.x
        Public Property y As Integer Implements CLMObject.y
        Public Property w As Integer = 100 Implements CLMObject.w
        Public Property h As Integer = 100 Implements CLMObject.h
        Public ReadOnly Property YRelativeToPage As Integer Implements CLMObject.YRelativeToPage
            Get
                If Parent Is Nothing Then Return 0
                Return y + Parent.YRelativeToPage
            End Get
        End Property
        Public Property floating As LMFloatingAttributes Implements CLMObject.floating
        Public Property display As LMDisplayAttributes Implements CLMObject.display
        Public Property autoheight As Boolean Implements CLMObject.autoheight
        Public Property min_height As Integer Implements CLMObject.min_height
        Public Property IsCanBeParent As Boolean Implements CLMObject.IsCanBeParent
        Public Property IsDockInParentAllowed As Boolean Implements CLMObject.IsDockInParentAllowed
        Public Property HasAutoHeight As Boolean Implements CLMObject.HasAutoHeight
        Public Property IsChildsAlign As LMChildsAlignAttributes Implements CLMObject.IsChildsAlign
        Public Property DockInParent As Boolean Implements CLMObject.DockInParent
        Public Property IsFullWidth As Boolean Implements CLMObject.IsFullWidth
        Public Property NeedContentAlignmentToolbar As Boolean Implements CLMObject.NeedContentAlignmentToolbar
        Public Property NeedPaddingToolbar As Boolean Implements CLMObject.NeedPaddingToolbar
        Public Property margin_left As Integer Implements CLMObject.margin_left
        Public Property margin_top As Integer Implements CLMObject.margin_top
        Public Property margin_right As Integer Implements CLMObject.margin_right
        Public Property margin_bottom As Integer Implements CLMObject.margin_bottom
        Public Property padding_left As Integer Implements CLMObject.padding_left
        Public Property padding_top As Integer Implements CLMObject.padding_top
        Public Property padding_right As Integer Implements CLMObject.padding_right
        Public Property padding_bottom As Integer Implements CLMObject.padding_bottom
        Public Property IsInitialyVisible As Boolean = True Implements CLMObject.IsInitialyVisible
        Public Property DelayApp As Integer Implements CLMObject.DelayApp

        Public ReadOnly Property ChildCount As Integer Implements CLMObject.ChildCount
            Get
                Return m_kernel.Objects.Values.Where(Function(o) o.Parent Is Me).Count()
            End Get
        End Property

        Public Function GetParentObject() As Object Implements CLMObject.GetParentObject
            Return Parent
        End Function

        Public Sub GetBranch(ByVal index As Integer, ByRef branch As CLMBranch) Implements CLMObject.GetBranch
            While Branches.Count <= index
                Branches.Add(New CLMBranch())
            End While
            branch = Branches(index)
        End Sub

        Public Sub GetEventsName(ByRef names() As String) Implements CLMObject.GetEventsName
            names = EventsName
        End Sub

        Public Sub GetEventsDescription(ByRef descriptions() As String) Implements CLMObject.GetEventsDescription
            descriptions = EventsDescription
        End Sub
    End Class

    ''' <summary>Where an object links to: a page of the site, or an address.</summary>
    Public Class CLMBranch
        Public LinkTo As String = ""
        Public jQEffect As String = "slide"

        Public Function IsBranchingSomewhere() As Boolean
            Return LinkTo <> ""
        End Function

        ''' <summary>A page of the site becomes its exported file; an address stays as it is.</summary>
        Public Function GetLinkToForjQuery() As String
            If LinkTo.Contains(":") OrElse LinkTo.StartsWith("#") OrElse Path.HasExtension(LinkTo) Then Return LinkTo
            Return LinkTo & ".html"
        End Function
    End Class

    Public Class CLMKernel
        Public Const KernelVersion As String = "10.0.0.0"
        ''' <summary>The project's palette: the colours that "GlobalColorN" names stand for.</summary>
        Public Shared ReadOnly Palette As New Dictionary(Of String, Color) From {
            {"GlobalColor1", Color.FromArgb(255, 255, 255, 255)},
            {"GlobalColor2", Color.FromArgb(255, 0, 0, 0)},
            {"GlobalColor3", Color.FromArgb(255, 51, 102, 153)},
            {"GlobalColor4", Color.FromArgb(255, 204, 51, 51)},
            {"GlobalColor5", Color.FromArgb(128, 238, 238, 238)}}

        Public ReadOnly Objects As New Dictionary(Of String, CLMObjectClass)
        ''' <summary>Snapshots of objects before each change: the object's name and what it saved.</summary>
        Public ReadOnly UndoStack As New Stack(Of KeyValuePair(Of String, KernFileIO.KernFileIO))
        Public ProjectPath As String
        Public WebPath As String
        Public CurrentPageFilename As String = ""
        Private ReadOnly m_mobile As Boolean
        Private m_curPageVersion As String = KernelVersion

        Public Event PropertyChanged(ByVal objectname As String)
        Public Event SizeChanged(ByVal objectname As String)

        Public Sub New(ByVal mobile As Boolean, ByVal projectFolder As String)
            m_mobile = mobile
            ProjectPath = Path.GetFullPath(projectFolder) & Path.DirectorySeparatorChar
            WebPath = ProjectPath & "web" & Path.DirectorySeparatorChar
        End Sub

        Public Function isjQueryMobileVersion() As Boolean
            Return m_mobile
        End Function

        ''' <summary>"a.b.c.d" as a number that orders versions: a + b/1e3 + c/1e6 + d/1e9.</summary>
        Public Function VersionStringToDouble(ByVal version As String) As Double
            Dim result As Double = 0
            Dim scale As Double = 1
            For Each part As String In version.Split("."c)
                result += CDbl(part) * scale
                scale /= 1000
            Next
            Return result
        End Function

        ''' <summary>The version of the page being loaded, or of this kernel once saved.</summary>
        Public Function GetCurPageVersion() As Double
            Return VersionStringToDouble(m_curPageVersion)
        End Function

        Public Function GetCurrentPageFilename() As String
            Return CurrentPageFilename
        End Function

#Region "Paths and files"
        ''' <summary>Either slash becomes this system's separator.</summary>
        Private Shared Function NativePath(ByVal filename As String) As String
            Return filename.Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
        End Function

        Public Function FileToAbsolutePath(ByVal filename As String) As String
            If filename = "" Then Return ""
            filename = NativePath(filename)
            If Path.IsPathRooted(filename) Then Return filename
            Return ProjectPath & filename
        End Function

        ''' <summary>Relative to the project folder when the file lies in it.</summary>
        Public Function FileToRelatifPath(ByVal filename As String) As String
            filename = NativePath(filename)
            If filename.StartsWith(ProjectPath) Then Return filename.Substring(ProjectPath.Length)
            Return filename
        End Function

        ''' <summary>Relative to the web (export) folder, with "/", as a page links to it.</summary>
        Public Function FileToRelatifPathWeb(ByVal filename As String) As String
            filename = NativePath(filename)
            If filename.StartsWith(WebPath) Then filename = filename.Substring(WebPath.Length)
            Return filename.Replace(Path.DirectorySeparatorChar, "/"c)
        End Function

        ''' <summary>1 when the file is there, 0 when it is missing.</summary>
        Public Function CheckFile(ByVal filename As String, ByVal index As Integer, ByVal flags As Integer, ByVal pagefilename As String, ByVal objectname As String, ByVal message As String) As Integer
            Return If(filename <> "" AndAlso File.Exists(NativePath(filename)), 1, 0)
        End Function

        ''' <summary>Copies the file into the project's folder and points the name at the copy.</summary>
        Public Sub ImportFileToProject(ByRef filename As String, ByVal folder As String)
            Dim source As String = NativePath(filename)
            Dim target As String = Path.Combine(ProjectPath, folder, Path.GetFileName(source))
            If source <> target Then
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                File.Copy(source, target, True)
            End If
            filename = target
        End Sub

        ''' <summary>
        ''' The file's name in the export's images folder. 0: the source is missing; 1: the copy
        ''' there is up to date; 2: it must be copied.
        ''' </summary>
        Public Function GetExportName(ByVal filename As String, ByRef exportname As String) As Integer
            Dim source As String = NativePath(filename)
            exportname = Path.Combine(WebPath, "images", Path.GetFileName(source))
            If Not File.Exists(source) Then Return 0
            If File.Exists(exportname) AndAlso File.GetLastWriteTimeUtc(exportname) >= File.GetLastWriteTimeUtc(source) Then Return 1
            Return 2
        End Function

        ''' <summary>Copies when the target is missing or older than the source.</summary>
        Public Sub FCopyCheckDate(ByVal source As String, ByVal target As String)
            If Not File.Exists(target) OrElse File.GetLastWriteTimeUtc(target) < File.GetLastWriteTimeUtc(source) Then
                File.Copy(source, target, True)
            End If
        End Sub
#End Region

        ''' <summary>
        ''' "ARGB:AARRGGBB" or a palette name: alpha as 0 to 1, the three channels, and the palette
        ''' index (-1 for a plain colour). An unknown name gives transparent black.
        ''' </summary>
        Public Sub FindColorInPalette(ByVal colorname As String, ByRef alpha As Double, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer, ByRef index As Integer, ByVal defaultIndex As Integer)
            Dim c As Color = Color.FromArgb(0, 0, 0, 0)
            index = -1
            If colorname IsNot Nothing AndAlso colorname.StartsWith("ARGB:") AndAlso colorname.Length = 13 Then
                c = Color.FromArgb(Convert.ToInt32(colorname.Substring(5), 16))
            ElseIf colorname IsNot Nothing AndAlso Palette.ContainsKey(colorname) Then
                c = Palette(colorname)
                index = Palette.Keys.ToList().IndexOf(colorname)
            End If
            alpha = c.A / 255
            r = c.R
            g = c.G
            b = c.B
        End Sub

#Region "Objects"
        Public Function CreateObject(ByVal name As String, ByVal dllname As String, ByVal parent As CLMObjectClass) As CLMObjectClass
            Dim obj As New CLMObjectClass(Me, name, dllname)
            obj.Parent = parent
            Objects.Add(name, obj)
            Return obj
        End Function

        ''' <summary>Hands the wrapper to the plug-in object that manages it.</summary>
        Public Sub Attach(ByVal obj As CLMObjectClass, ByVal manager As CLMManageObject)
            obj.ManageObject = manager
            manager.Init(obj)
        End Sub

        Public Function GetPageObjectName() As String
            For Each obj As CLMObjectClass In Objects.Values
                If obj.dllname.ToUpper() = "LMPAGE.DLL" Then Return obj.objectname
            Next
            Return ""
        End Function

        Public Sub GetObjectFromName(ByVal name As String, ByRef obj As CLMObject)
            Dim found As CLMObjectClass = Nothing
            Objects.TryGetValue(name, found)
            obj = found
        End Sub

        ''' <summary>Moves an object into another container and tells its plug-in.</summary>
        Public Sub MoveObject(ByVal obj As CLMObjectClass, ByVal newParent As CLMObjectClass)
            obj.Parent = newParent
            If obj.ManageObject IsNot Nothing Then obj.ManageObject.OnParentChanged()
        End Sub

        ''' <summary>The host's duplicate: a new object of the same kind beside the source, settings copied.</summary>
        Public Function DuplicateObject(ByVal source As CLMManageObject) As CLMManageObject
            Dim src As CLMObjectClass = CType(source.m_privateobjectwrp, CLMObjectClass)
            Dim n As Integer = 2
            While Objects.ContainsKey(src.objectname & n)
                n += 1
            End While
            Dim copy As CLMObjectClass = CreateObject(src.objectname & n, src.dllname, src.Parent)
            copy.x = src.x + 10
            copy.y = src.y + 10
            copy.w = src.w
            copy.h = src.h
            Dim manager As CLMManageObject = CType(Activator.CreateInstance(source.GetType()), CLMManageObject)
            Attach(copy, manager)
            manager.CopyFrom(source)
            Return manager
        End Function

        Public Sub ReflectPropertyChange(ByVal objectname As String)
            RaiseEvent PropertyChanged(objectname)
        End Sub

        Public Sub ReflectSizeChange(ByVal objectname As String)
            RaiseEvent SizeChanged(objectname)
        End Sub

        ''' <summary>Keeps what the object's plug-in saves now, before it changes.</summary>
        Public Sub PushUndoModifyObject(ByVal obj As CLMObject, ByVal grouped As Boolean)
            Dim snapshot As New KernFileIO.KernFileIO()
            Dim manager As CLMManageObject = CType(obj, CLMObjectClass).ManageObject
            If manager IsNot Nothing Then manager.Save(snapshot)
            UndoStack.Push(New KeyValuePair(Of String, KernFileIO.KernFileIO)(obj.objectname, snapshot))
        End Sub
#End Region

#Region "The host's page file and export"
        ''' <summary>A page file: the kernel's version, the object's marker tag, then what it saves.</summary>
        Public Sub SavePage(ByVal filename As String, ByVal manager As CLMManageObject)
            CurrentPageFilename = filename
            m_curPageVersion = KernelVersion
            manager.PreSave()
            Dim fio As New KernFileIO.KernFileIO()
            fio.WriteString(KernelVersion)
            fio.WriteString(manager.SetPageMarkerTag())
            manager.Save(fio)
            fio.SaveToFile(filename)
        End Sub

        ''' <summary>False when the page holds another kind of object or the object fails to load.</summary>
        Public Function LoadPage(ByVal filename As String, ByVal manager As CLMManageObject) As Boolean
            Dim fio As KernFileIO.KernFileIO = KernFileIO.KernFileIO.OpenFile(filename)
            Dim tag As String = ""
            CurrentPageFilename = filename
            fio.LoadStringW(m_curPageVersion)
            fio.LoadStringW(tag)
            If tag <> manager.SetPageMarkerTag() Then Return False
            Return manager.Load(fio)
        End Function

        ''' <summary>
        ''' Writes the page of one object and the objects inside it into the folder as index.html:
        ''' the style of each, its HTML with the children's inside, then its script.
        ''' </summary>
        Public Function ExportPage(ByVal folder As String, ByVal manager As CLMManageObject) As String
            WebPath = Path.GetFullPath(folder) & Path.DirectorySeparatorChar
            Directory.CreateDirectory(WebPath)
            Dim css As New KernFileIO.KernFileIO(), html As New KernFileIO.KernFileIO(), js As New KernFileIO.KernFileIO()
            ExportObject(manager, css, html, js, 1)
            Dim page As String = "<!DOCTYPE html>" & vbLf & "<html><head><meta charset=""utf-8"">" & vbLf &
                "<script src=""jquery.min.js""></script>" & vbLf & "<style>" & vbLf & String.Join(vbLf, css.Strings) & vbLf & "</style></head><body>" & vbLf &
                String.Join(vbLf, html.Strings) & vbLf & "<script>" & vbLf & "var LMObjects = []; var objindex = 0; function LMDiv(id) { return document.getElementById(id); }" & vbLf &
                "$(function() {" & vbLf & String.Join(vbLf, js.Strings) & vbLf & "});" & vbLf & "</script></body></html>" & vbLf
            Dim filename As String = Path.Combine(WebPath, "index.html")
            File.WriteAllText(filename, page)
            Return filename
        End Function

        Private Sub ExportObject(ByVal manager As CLMManageObject, ByVal css As KernFileIO.KernFileIO, ByVal html As KernFileIO.KernFileIO, ByVal js As KernFileIO.KernFileIO, ByVal zindex As Integer)
            Dim obj As CLMObjectClass = CType(manager.m_privateobjectwrp, CLMObjectClass)
            Dim userid As String = obj.objectname
            Dim tab As Integer = 0
            manager.ExportCSSObject(css, GetCSSRule(obj, zindex), "", userid, zindex, obj.IsInitialyVisible, obj.x, obj.y, obj.w, obj.h)
            manager.ExportHTMLLayoutObjectPre(html, "", "", "", userid, tab)
            For Each child As CLMObjectClass In Objects.Values.Where(Function(o) o.Parent Is obj AndAlso o.ManageObject IsNot Nothing).ToList()
                ExportObject(child.ManageObject, css, html, js, zindex + 1)
            Next
            manager.ExportHTMLLayoutObjectNext(html, "", tab)
            manager.ExportToDHTML(js, userid, If(m_mobile, "", "'" & userid & "'"))
        End Sub

        ''' <summary>The rule the host builds for an object, declarations written name:value.</summary>
        Private Function GetCSSRule(ByVal obj As CLMObjectClass, ByVal zindex As Integer) As String
            Dim floats As Boolean = (obj.floating = LMFloatingAttributes.LM_FLOATING_YES)
            Dim rule As String = "#" & obj.objectname & "{position:" & If(floats, "relative", "absolute") & ";"
            If Not floats Then rule &= "left:" & obj.x & "px;top:" & obj.y & "px;"
            rule &= "width:" & obj.w & "px;height:" & If(obj.autoheight, "auto", obj.h & "px") & ";"
            If floats Then rule &= "float:left;"
            If m_mobile Then
                rule &= "min-height:" & obj.min_height & "px;margin-left:" & obj.margin_left & "px;margin-top:" & obj.margin_top &
                        "px;margin-right:" & obj.margin_right & "px;margin-bottom:" & obj.margin_bottom & "px;"
            End If
            Return rule & "z-index:" & zindex & ";}"
        End Function
#End Region
    End Class

End Namespace
