''' <summary>
''' Flow Alarm: the alarm mode, limits, delay and latch, read from "a,s".
''' </summary>
Public Class FlowAlarmPanel : Inherits TaskPanelBase

    Public Shared panelInstance As FlowAlarmPanel
    Friend RadioButton1 As New RadioButton
    Friend lblAlarmStatus As New Label
    Friend txtAlarmHFL As New TextBox
    Friend lblHFU As New Label
    Friend txtAlarmLFL As New TextBox
    Friend lblLFU As New Label
    Friend NumericUpDown1 As New NumericUpDown
    Friend CheckBox3 As New CheckBox

    ''' <summary>
    ''' Lazily creates the one shared panel; each later call returns the same instance.
    ''' </summary>
    Public Shared Function GetInstance() As FlowAlarmPanel
        If (panelInstance Is Nothing) Then panelInstance = New FlowAlarmPanel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.DescriptionTextBox.Text = "Reads the flow alarm settings."
        Me.GroupBox2.Text = "Flow Alarm"
        Me.ExececuteMethodButton.Visible = False
        RadioButton1.Text = "Enabled"
        ' A NumericUpDown's default maximum is 100, so it is raised to allow an action delay of up
        ' to 3600 seconds, one hour.
        NumericUpDown1.Maximum = 3600
        CheckBox3.Text = "Latch"
        AddRow("Mode:", RadioButton1)
        AddRow("Alarm Status:", lblAlarmStatus)
        AddRow("High Flow Limit:", txtAlarmHFL)
        ' The empty caption gives this label a row of its own under the high limit box; the low
        ' limit gets the same below.
        AddRow("", lblHFU)
        AddRow("Low Flow Limit:", txtAlarmLFL)
        AddRow("", lblLFU)
        AddRow("Action Delay, Sec:", NumericUpDown1)
        AddRow("", CheckBox3)
        ReadCommands = New String() {"a,s"}
    End Sub
End Class
