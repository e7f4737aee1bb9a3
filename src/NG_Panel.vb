''' <summary>
''' Priming and pressure readings of the device (replies to "ng"). Nothing opens it yet: it holds only the controls that the reply parsers write.
''' </summary>
Public Class NG_Panel : Inherits TaskPanelBase

    Public Shared panelInstance As NG_Panel
    Friend RadioButton1 As New RadioButton
    Friend RadioButton2 As New RadioButton
    Friend TextBox1 As New TextBox
    Friend TextBox2 As New TextBox
    Friend TextBox3 As New TextBox
    Friend TextBox4 As New TextBox
    Friend TextBox5 As New TextBox
    Friend TextBox6 As New TextBox

    Public Shared Function GetInstance() As NG_Panel
        If (panelInstance Is Nothing) Then panelInstance = New NG_Panel()
        Return panelInstance
    End Function
End Class
