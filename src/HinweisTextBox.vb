''' <summary>
''' TextBox with a PlaceholderText property, which the TextBox of net48 and Mono lacks. The hint is
''' drawn in gray after the box has painted itself, while it is empty and not focused.
''' </summary>
Public Class HinweisTextBox
    Inherits TextBox

    Private Const WM_PAINT As Integer = &HF
    Private _placeholderText As String = ""

    Public Property PlaceholderText As String
        Get
            Return _placeholderText
        End Get
        Set(value As String)
            _placeholderText = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = WM_PAINT AndAlso Text.Length = 0 AndAlso Not Focused Then
            Using g As Graphics = CreateGraphics()
                TextRenderer.DrawText(g, _placeholderText, Font, ClientRectangle, SystemColors.GrayText, TextFormatFlags.Left)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        Invalidate()
    End Sub
End Class
