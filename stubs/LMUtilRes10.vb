' Stand-in for the host program's utility controls (the real host is not to be had): the nine-way
' position picker and the file name box.
Namespace LMUtilRes10

    ''' <summary>Picks one of nine positions; setting Position raises PositionChanged.</summary>
    Public Class LMTextPos
        Inherits UserControl
        ''' <summary>In the integer order of the panel's docking positions.</summary>
        Public Enum TextPosition
            MiddleCenter
            MiddleLeft
            TopCenter
            MiddleRight
            BottomCenter
            TopLeft
            TopRight
            BottomLeft
            BottomRight
        End Enum
        Public Event PositionChanged()
        Private m_position As TextPosition
        Private ReadOnly m_buttons As New Dictionary(Of TextPosition, RadioButton)

        Public Sub New()
            For Each pos As TextPosition In [Enum].GetValues(GetType(TextPosition))
                Dim name As String = pos.ToString()
                Dim column As Integer = If(name.EndsWith("Left"), 0, If(name.EndsWith("Center"), 1, 2))
                Dim row As Integer = If(name.StartsWith("Top"), 0, If(name.StartsWith("Middle"), 1, 2))
                Dim button As New RadioButton() With {.Left = column * 20, .Top = row * 20, .Size = New Size(18, 18), .Tag = pos}
                AddHandler button.Click, Sub(sender, e) Position = CType(CType(sender, RadioButton).Tag, TextPosition)
                m_buttons.Add(pos, button)
                Controls.Add(button)
            Next
        End Sub

        Public Property Position As TextPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As TextPosition)
                m_position = value
                m_buttons(value).Checked = True
                RaiseEvent PositionChanged()
            End Set
        End Property
    End Class

    ''' <summary>Shows a file's path; the user does not type in it.</summary>
    Public Class LMPathBox
        Inherits TextBox
        Public Sub New()
            [ReadOnly] = True
        End Sub
    End Class

End Namespace
