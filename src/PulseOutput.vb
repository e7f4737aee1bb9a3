''' <summary>
''' Pulse Output: a plain panel; the device settings it stands for have no content in the program yet.
''' </summary>
Public Class PulseOutput : Inherits TaskPanelBase

    Public Shared panelInstance As PulseOutput

    Public Shared Function GetInstance() As PulseOutput
        If (panelInstance Is Nothing) Then panelInstance = New PulseOutput()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.GroupBox2.Text = "Pulse Output"
        Me.ExececuteMethodButton.Visible = False
    End Sub
End Class
