' The host's part, and no more: a page with one panel, drawn, with the panel's tab, the host's own
' tabs and a property grid; Save writes the page file, Export writes the page as HTML.
' Usage: Example.exe [--mobile] [page file] [export folder]
Imports System.IO
Imports KernelManageObject
Imports LMHypKernelWrp10
Imports LMPanel

Module Program

    ''' <summary>
    ''' The "--mobile" flag may stand anywhere among the arguments, and the rest are taken by
    ''' position, so "Example.exe a.lmpage --mobile out" and "Example.exe --mobile a.lmpage out"
    ''' both give the page file a.lmpage and the folder out. Relative paths are resolved against the
    ''' current directory.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim mobile As Boolean = args.Contains("--mobile")
        Dim rest() As String = args.Where(Function(a) a <> "--mobile").ToArray()
        Dim pageFile As String = Path.GetFullPath(If(rest.Length > 0, rest(0), "page.lmpage"))
        Dim exportFolder As String = Path.GetFullPath(If(rest.Length > 1, rest(1), "export"))

        ' The page file's folder becomes the kernel's project folder, so relative file names that
        ' the panel keeps are resolved next to the page file.
        Dim kernel As New CLMKernel(mobile, Path.GetDirectoryName(pageFile))
        Dim page As CLMObjectClass = kernel.CreateObject("page", "LMPAGE.DLL", Nothing)
        Dim panelObject As CLMObjectClass = kernel.CreateObject("panel1", "LMPanel.dll", page)
        Dim panel As New OBJPanel()
        ' Attach hands the wrapper to the panel through Init, so every later call reaches a panel
        ' that already holds its wrapper.
        kernel.Attach(panelObject, panel)
        panel.GetDefaultWH(panelObject.w, panelObject.h)
        panelObject.x = 20
        panelObject.y = 20
        ' A missing page file is not an error: the panel keeps its default size and place, and
        ' Save creates the file. A file that fails to load is reported, and the window still
        ' opens.
        If File.Exists(pageFile) AndAlso Not kernel.LoadPage(pageFile, panel) Then
            MsgBox("The page could not be loaded: " & pageFile)
        End If

        Dim form As New Form() With {.Text = "Panel - " & pageFile, .Size = New Size(1100, 720)}
        Dim split As New SplitContainer() With {.Dock = DockStyle.Fill}
        Dim canvas As New Panel() With {.Dock = DockStyle.Fill, .BackColor = Color.White}
        ' Each object draws within its own place on the page, as in the host's editor.
        AddHandler canvas.Paint, Sub(sender, e)
                                     ' The clip is one pixel wider and taller than the object, so
                                     ' lines drawn on its right and bottom edges stay visible: a
                                     ' 100 by 100 panel at 20,20 may paint x and y from 20 up to
                                     ' 120.
                                     e.Graphics.SetClip(New Rectangle(panelObject.x, panelObject.y, panelObject.w + 1, panelObject.h + 1))
                                     panel.Draw(e.Graphics, panelObject.x, panelObject.y, panelObject.w, panelObject.h)
                                 End Sub
        ' The page is the canvas: when its size changes, a docked panel is placed again.
        AddHandler canvas.Resize, Sub(sender, e)
                                      ' The page takes the canvas's size, so a docked panel is
                                      ' placed again against the area that can be seen.
                                      page.w = canvas.ClientSize.Width
                                      page.h = canvas.ClientSize.Height
                                      If panel.m_dockingEnabled Then panel.ReflectDockingPosition()
                                      canvas.Invalidate()
                                  End Sub
        AddHandler kernel.PropertyChanged, Sub(name) canvas.Invalidate()
        AddHandler kernel.SizeChanged, Sub(name) canvas.Invalidate()
        split.Panel1.Controls.Add(canvas)

        Dim tabs As New TabControl() With {.Dock = DockStyle.Fill}
        Dim tabPanel As New TabPage("Panel") With {.AutoScroll = True}
        panel.ShowTabElement(tabPanel)
        tabs.TabPages.Add(tabPanel)
        Dim hostTabs As New Dictionary(Of String, CLMHostTab)
        For Each title As String In {"Options", "Actions", "Roll-over", "Link", "Position"}
            hostTabs.Add(title, New CLMHostTab() With {.Dock = DockStyle.Fill})
        Next
        ' Each host tab is handed to the panel before the tabs are shown. For Link, the tab that
        ' GetTabLink returns takes the place of the one given, and the CType fails if it is not a
        ' CLMHostTab.
        panel.SetTabOptions(hostTabs("Options"))
        panel.SetTabActions(hostTabs("Actions"))
        panel.SetTabRollOver(hostTabs("Roll-over"))
        hostTabs("Link") = CType(panel.GetTabLink(hostTabs("Link")), CLMHostTab)
        panel.SetTabPosition(hostTabs("Position"))
        For Each hostTab In hostTabs
            Dim hostPage As New TabPage(hostTab.Key)
            hostPage.Controls.Add(hostTab.Value)
            tabs.TabPages.Add(hostPage)
        Next
        ' Edits in the grid go to the panel's property class, and each edit redraws the canvas.
        Dim grid As New PropertyGrid() With {.Dock = DockStyle.Fill, .SelectedObject = panel.GetPropertyClass()}
        AddHandler grid.PropertyValueChanged, Sub(sender, e) canvas.Invalidate()
        Dim gridPage As New TabPage("Properties")
        gridPage.Controls.Add(grid)
        tabs.TabPages.Add(gridPage)
        split.Panel2.Controls.Add(tabs)

        Dim tools As New ToolStrip()
        tools.Items.Add("Save", Nothing, Sub(sender, e)
                                             kernel.SavePage(pageFile, panel)
                                             form.Text = "Panel - saved " & pageFile
                                         End Sub)
        tools.Items.Add("Export", Nothing, Sub(sender, e) form.Text = "Panel - exported " & kernel.ExportPage(exportFolder, panel))
        form.Controls.Add(split)
        form.Controls.Add(tools)
        split.SplitterDistance = 580
        Application.Run(form)
    End Sub

End Module
