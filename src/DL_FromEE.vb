''' <summary>
''' Data log reader. Nothing shows it yet: it holds only the units label that Process_U_Message
''' writes while DL_Active is set.
''' </summary>
Public Class DL_FromEE : Inherits Form

    Friend DL_Active As Boolean = False
    Friend lblEU As New Label
End Class
