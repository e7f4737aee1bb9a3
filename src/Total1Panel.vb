''' <summary>
''' Totalizer #1: the totalizer's mode, count direction, start flow, volume limit, delays and
''' reading, read from "t,1,s" and "t,1,r". Total2Panel shows totalizer #2 the same way.
''' </summary>
Public Class Total1Panel : Inherits TaskPanelBase

    ''' <summary>
    ''' Total2Panel shadows this with its own field, so each totalizer panel keeps its own shared
    ''' instance.
    ''' </summary>
    Public Shared panelInstance As Total1Panel
    Friend RestoreCompleted As Boolean = False
    Friend Timer1 As New Timer
    Friend RadioButton1 As New RadioButton
    Friend cmbFlowAlarmPV As New ComboBox
    Friend txtAlarmHFL As New TextBox
    Friend txtAlarmLFL As New TextBox
    Friend lblLFU As New Label
    Friend txtPODelay As New TextBox
    Friend chbARMode As New CheckBox
    Friend txtARDelay As New TextBox
    Friend lblToalReading As New Label
    Friend lblTVEU As New Label

    Public Shared Function GetInstance() As Total1Panel
        ' Passing 1 selects totalizer #1. The number feeds the description, the group caption and
        ' both read commands.
        If (panelInstance Is Nothing) Then panelInstance = New Total1Panel(1)
        Return panelInstance
    End Function

    ''' <summary>
    ''' Protected, so only this class and its subclasses, such as Total2Panel, choose the totalizer
    ''' number.
    ''' </summary>
    Protected Sub New(ByVal totalizerNumber As Integer)
        MyBase.New()
        Me.DescriptionTextBox.Text = "Reads the settings and the reading of totalizer #" & totalizerNumber & "."
        Me.GroupBox2.Text = "Totalizer #" & totalizerNumber
        Me.ExececuteMethodButton.Visible = False
        RadioButton1.Text = "Enabled"
        cmbFlowAlarmPV.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFlowAlarmPV.Items.AddRange(New Object() {"Count Up", "Count Down"})
        chbARMode.Text = "Auto Reset"
        ' Rows go down the group in the order of these calls, 26 pixels apart, starting at 20.
        ' After the tenth row nextRowTop is 280, and 280 + 30 > 300, so only that row makes
        ' GroupBox2 grow by 26 and moves both buttons down to 326.
        AddRow("Mode:", RadioButton1)
        AddRow("Count Direction:", cmbFlowAlarmPV)
        AddRow("Start Totalizer at Flow:", txtAlarmHFL)
        AddRow("Volume Limit:", txtAlarmLFL)
        ' An empty caption still takes a full row, so this label sits on its own line under
        ' "Volume Limit".
        AddRow("", lblLFU)
        AddRow("Power On Delay:", txtPODelay)
        AddRow("", chbARMode)
        AddRow("Auto Reset Delay:", txtARDelay)
        AddRow("Reading:", lblToalReading)
        AddRow("", lblTVEU)
        ' For number 1 these are "t,1,s" then "t,1,r", queued in that order whenever the panel
        ' loads or "Reset Values" is clicked.
        ReadCommands = New String() {"t," & totalizerNumber & ",s", "t," & totalizerNumber & ",r"}
    End Sub
End Class
