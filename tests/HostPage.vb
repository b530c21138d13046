Imports System.IO
Imports LMHypKernelWrp10

''' <summary>A page with one panel on it, created as the host creates them, in a folder of its own.</summary>
Public Class HostPage
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "lmpanel-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Kernel As CLMKernel
    Public ReadOnly Page As CLMObjectClass
    Public ReadOnly PanelObject As CLMObjectClass
    Public ReadOnly Panel As New OBJPanel()

    ''' <summary>With a folder: another page of that project, as when the host opens it again.</summary>
    Public Sub New(Optional ByVal mobile As Boolean = False, Optional ByVal projectFolder As String = Nothing)
        If projectFolder IsNot Nothing Then Folder = projectFolder
        Directory.CreateDirectory(Folder)
        Kernel = New CLMKernel(mobile, Folder)
        Page = Kernel.CreateObject("page", "LMPAGE.DLL", Nothing)
        Page.w = 1000
        Page.h = 800
        PanelObject = Kernel.CreateObject("panel1", "LMPanel.dll", Page)
        Kernel.Attach(PanelObject, Panel)
        Panel.GetDefaultWH(PanelObject.w, PanelObject.h)
    End Sub

    ''' <summary>A bitmap file of one colour in the page's folder.</summary>
    Public Function MakeImage(ByVal name As String, ByVal w As Integer, ByVal h As Integer, ByVal fill As Color) As String
        Dim filename As String = Path.Combine(Folder, name)
        Using bmp As New Bitmap(w, h)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(fill)
            End Using
            bmp.Save(filename, If(name.EndsWith(".png"), Imaging.ImageFormat.Png, Imaging.ImageFormat.Jpeg))
        End Using
        Return filename
    End Function
End Class

''' <summary>The panel's tab shown in a window, as the host shows it.</summary>
Public Class ShownTab
    Implements IDisposable
    Public ReadOnly Window As New Form()
    Public ReadOnly Page As New TabPage("Panel")
    Public ReadOnly Tab As TabPanel

    Public Sub New(ByVal panel As OBJPanel)
        Dim tabs As New TabControl() With {.Dock = DockStyle.Fill}
        tabs.TabPages.Add(Page)
        Window.Controls.Add(tabs)
        Window.Show()
        panel.ShowTabElement(Page)
        Tab = CType(Page.Controls(0), TabPanel)
    End Sub

    ''' <summary>A control of the tab, by its name.</summary>
    Public Function Item(Of T As Control)(ByVal name As String) As T
        Return CType(Tab.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>The tab is kept for the next panel, as the host keeps it; the window goes.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Page.Controls.Clear()
        Window.Dispose()
    End Sub
End Class
