''' <summary>
''' One record of the system events log (replies to "sl"). Nothing opens it yet: it holds only the controls that the reply parsers write.
''' </summary>
Public Class SEL_Panel : Inherits TaskPanelBase

    Public Shared panelInstance As SEL_Panel
    Friend lblSEL_CI As New Label
    Friend lblSEL_RC As New Label
    Friend NumericUpDown1 As New NumericUpDown
    Friend RadioButton1 As New RadioButton
    Friend RadioButton2 As New RadioButton
    Friend lblDate As New Label
    Friend lblTime As New Label
    Friend lblEventCode As New Label
    Friend lblEventDesc As New Label

    Public Shared Function GetInstance() As SEL_Panel
        If (panelInstance Is Nothing) Then panelInstance = New SEL_Panel()
        Return panelInstance
    End Function
End Class
