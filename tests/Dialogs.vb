Imports System.Reflection

''' <summary>Answers the message boxes that an action shows, as a user would, and keeps their texts.</summary>
Public Module Dialogs
    ''' <summary>
    ''' The 50 ms WinForms timer ticks only while a message loop runs, and a modal message box runs
    ''' one, so the handler answers boxes that action shows.
    ''' </summary>
    Public Function MessagesShownBy(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' ToList copies OpenForms first, so closing a form does not
                                   ' alter the collection being walked.
                                   For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If form.GetType().Name = "MessageBoxForm" Then
                                           ' The text is read by reflection from a non-public
                                           ' instance field named msgbox_text.
                                           texts.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
                                           form.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            ' Disposing in Finally stops the polling even when action throws.
            timer.Dispose()
        End Try
        Return texts
    End Function
End Module
