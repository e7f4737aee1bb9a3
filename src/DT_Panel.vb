''' <summary>
''' Date and time of the device (replies to "c,r"). Nothing opens it yet: it holds only the controls that the reply parsers write.
''' </summary>
Public Class DT_Panel : Inherits TaskPanelBase

    Public Shared panelInstance As DT_Panel
    Friend txtDate As New TextBox
    Friend txtTime As New TextBox

    Public Shared Function GetInstance() As DT_Panel
        If (panelInstance Is Nothing) Then panelInstance = New DT_Panel()
        Return panelInstance
    End Function
End Class
