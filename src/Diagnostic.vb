''' <summary>
''' Diagnostic view. Nothing shows it yet: it holds only the labels that Process_READ_Message
''' writes while FormCompLoaded is set.
''' </summary>
Public Class Diagnostic : Inherits Form

    Friend FormCompLoaded As Boolean = False
    Friend lblDescr(10) As Label
    Friend lblADUstatus As New Label

    Public Sub New()
        For i As Integer = 0 To 10
            lblDescr(i) = New Label
        Next
    End Sub
End Class
