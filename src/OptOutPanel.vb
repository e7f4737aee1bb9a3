''' <summary>
''' Digital Outputs: a plain panel; the device settings it stands for have no content in the program yet.
''' </summary>
Public Class OptOutPanel : Inherits TaskPanelBase

    Public Shared panelInstance As OptOutPanel

    Public Shared Function GetInstance() As OptOutPanel
        If (panelInstance Is Nothing) Then panelInstance = New OptOutPanel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.GroupBox2.Text = "Digital Outputs"
        Me.ExececuteMethodButton.Visible = False
    End Sub
End Class
