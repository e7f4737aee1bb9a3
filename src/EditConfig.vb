''' <summary>
''' Configuration editor. Nothing shows it yet: it holds only what the reply parsers write, and
''' they write txtBoxes only while ReadyToReadEE is set.
''' </summary>
Public Class EditConfig : Inherits Form

    Friend ReadyToReadEE As Boolean = False
    Friend txtBoxes(13) As TextBox

    Public Sub New()
        For i As Integer = 0 To 13
            txtBoxes(i) = New TextBox
        Next
    End Sub
End Class
