Imports System.IO
Imports LMHypKernelWrp10

''' <summary>A page with one panel on it, created as the host creates them, in a folder of its own.</summary>
Public Class HostPage
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "lmpanel-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Kernel As CLMKernel
    Public ReadOnly Page As CLMObjectClass
    Public ReadOnly PanelObject As CLMObjectClass
    Public ReadOnly Panel As New OBJPanel()

    Public Sub New(Optional ByVal mobile As Boolean = False)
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
