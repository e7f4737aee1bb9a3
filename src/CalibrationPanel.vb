''' <summary>
''' Calibration Parameters: a plain panel; the device settings it stands for have no content in the program yet.
''' </summary>
Public Class CalibrationPanel : Inherits TaskPanelBase

    Public Shared panelInstance As CalibrationPanel

    Public Shared Function GetInstance() As CalibrationPanel
        If (panelInstance Is Nothing) Then panelInstance = New CalibrationPanel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.GroupBox2.Text = "Calibration Parameters"
        Me.ExececuteMethodButton.Visible = False
    End Sub
End Class
