''' <summary>
''' Signal Conditioner: a plain panel; the device settings it stands for have no content in the program yet.
''' </summary>
Public Class PWM_DSP_Panel : Inherits TaskPanelBase

    Public Shared panelInstance As PWM_DSP_Panel

    Public Shared Function GetInstance() As PWM_DSP_Panel
        If (panelInstance Is Nothing) Then panelInstance = New PWM_DSP_Panel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.GroupBox2.Text = "Signal Conditioner"
        Me.ExececuteMethodButton.Visible = False
    End Sub
End Class
