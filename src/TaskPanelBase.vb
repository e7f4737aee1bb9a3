''' <summary>
''' Base of the settings panels shown in MeterSettingsDialog: a description on top, and GroupBox2
''' holding the panel's own controls with the "Set Values" and "Reset Values" buttons.
''' </summary>
Public Class TaskPanelBase
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ExececuteMethodButton As System.Windows.Forms.Button
    Friend WithEvents ResetValuesButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MethodNameLabel As System.Windows.Forms.Label

    Public Sub New()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ExececuteMethodButton = New System.Windows.Forms.Button
        Me.ResetValuesButton = New System.Windows.Forms.Button
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.MethodNameLabel = New System.Windows.Forms.Label
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Location = New System.Drawing.Point(3, 3)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.ReadOnly = True
        Me.DescriptionTextBox.Size = New System.Drawing.Size(361, 67)
        Me.DescriptionTextBox.TabStop = False
        '
        'MethodNameLabel
        '
        Me.MethodNameLabel.AutoSize = True
        Me.MethodNameLabel.Location = New System.Drawing.Point(3, 76)
        Me.MethodNameLabel.Name = "MethodNameLabel"
        '
        'ExececuteMethodButton
        '
        Me.ExececuteMethodButton.Location = New System.Drawing.Point(230, 300)
        Me.ExececuteMethodButton.Name = "ExececuteMethodButton"
        Me.ExececuteMethodButton.Size = New System.Drawing.Size(80, 23)
        Me.ExececuteMethodButton.Text = "Set Values"
        '
        'ResetValuesButton
        '
        Me.ResetValuesButton.Location = New System.Drawing.Point(316, 300)
        Me.ResetValuesButton.Name = "ResetValuesButton"
        Me.ResetValuesButton.Size = New System.Drawing.Size(80, 23)
        Me.ResetValuesButton.Text = "Reset Values"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ExececuteMethodButton)
        Me.GroupBox2.Controls.Add(Me.ResetValuesButton)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 95)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(410, 332)
        Me.GroupBox2.TabStop = False
        '
        'TaskPanelBase
        '
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.MethodNameLabel)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.AutoScroll = True
        Me.Name = "TaskPanelBase"
        Me.Size = New System.Drawing.Size(420, 432)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private nextRowTop As Integer = 20

    ''' <summary>
    ''' The reads that a panel queues when it is shown and when "Reset Values" is clicked; their
    ''' replies are written into the panel's controls by the parsers in ComPorts.
    ''' </summary>
    Protected ReadCommands As String()

    Private Sub TaskPanelBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReadValues()
    End Sub

    Private Sub ResetValuesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetValuesButton.Click
        ReadValues()
    End Sub

    Private Sub ReadValues()
        If ReadCommands Is Nothing Then Exit Sub
        For Each command As String In ReadCommands
            ComPorts.SendComandToTxQueue(command)
        Next
    End Sub

    ''' <summary>
    ''' Lays a panel's control out plainly in GroupBox2, one row below the last, with its caption
    ''' on the left.
    ''' </summary>
    Protected Sub AddRow(ByVal caption As String, ByVal ctl As System.Windows.Forms.Control)
        Dim lbl As New System.Windows.Forms.Label
        lbl.AutoSize = True
        lbl.Location = New System.Drawing.Point(10, nextRowTop + 3)
        lbl.Text = caption
        ctl.Location = New System.Drawing.Point(210, nextRowTop)
        If TypeOf ctl Is System.Windows.Forms.Label Then ctl.AutoSize = True
        GroupBox2.Controls.Add(lbl)
        GroupBox2.Controls.Add(ctl)
        nextRowTop += 26
        If nextRowTop + 30 > ExececuteMethodButton.Top Then
            GroupBox2.Height += 26
            ExececuteMethodButton.Top += 26
            ResetValuesButton.Top += 26
        End If
    End Sub
End Class
