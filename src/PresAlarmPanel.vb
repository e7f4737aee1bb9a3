''' <summary>
''' Pressure alarm settings (replies to "pa"). Nothing opens it yet: it holds only the controls that the reply parsers write.
''' </summary>
Public Class PresAlarmPanel : Inherits TaskPanelBase

    Public Shared panelInstance As PresAlarmPanel
    Friend RadioButton1 As New RadioButton
    Friend txtAlarmHPL As New TextBox
    Friend txtAlarmLPL As New TextBox
    Friend NumericUpDown1 As New NumericUpDown
    Friend CheckBox3 As New CheckBox

    Public Shared Function GetInstance() As PresAlarmPanel
        If (panelInstance Is Nothing) Then panelInstance = New PresAlarmPanel()
        Return panelInstance
    End Function
End Class
