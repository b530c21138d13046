' Stand-in for the host program's page file reader and writer (the real host is not to be had).
' A page file is a list of strings kept in order: one string a line, with "\" written "\\", a
' line feed "\n" and a carriage return "\r", so that every string comes back exactly as written.
Imports System.IO
Imports System.Text

Namespace KernFileIO

    Public Class KernFileIO
        ''' <summary>The strings written, or those still to be read, in order.</summary>
        Public ReadOnly Strings As New List(Of String)
        Private m_readIndex As Integer = 0

        Public Sub WriteString(ByVal str As String)
            Strings.Add(str)
        End Sub

        ''' <summary>Reads the next string; past the end it throws, as a truncated page does.</summary>
        Public Sub LoadStringW(ByRef str As String)
            If m_readIndex >= Strings.Count Then Throw New EndOfStreamException("No more strings in the page file")
            str = Strings(m_readIndex)
            m_readIndex += 1
        End Sub

        Public Sub SaveToFile(ByVal filename As String)
            Dim sb As New StringBuilder()
            For Each s As String In Strings
                sb.Append(s.Replace("\", "\\").Replace(vbLf, "\n").Replace(vbCr, "\r")).Append(vbLf)
            Next
            File.WriteAllText(filename, sb.ToString(), New UTF8Encoding(False))
        End Sub

        Public Shared Function OpenFile(ByVal filename As String) As KernFileIO
            Dim fio As New KernFileIO()
            For Each line As String In File.ReadAllText(filename, Encoding.UTF8).Split(ChrW(10))
                fio.Strings.Add(Unescape(line.TrimEnd(ChrW(13))))
            Next
            ' The last line feed closes the last string; it starts no string of its own.
            If fio.Strings.Count > 0 AndAlso fio.Strings(fio.Strings.Count - 1) = "" Then fio.Strings.RemoveAt(fio.Strings.Count - 1)
            Return fio
        End Function

        Private Shared Function Unescape(ByVal line As String) As String
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < line.Length
                If line(i) = "\"c AndAlso i + 1 < line.Length Then
                    i += 1
                    Select Case line(i)
                        Case "n"c : sb.Append(vbLf)
                        Case "r"c : sb.Append(vbCr)
                        Case Else : sb.Append(line(i))
                    End Select
                Else
                    sb.Append(line(i))
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function
    End Class

End Namespace
