<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalogOutCalDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblInputEU = New System.Windows.Forms.Label()
        Me.cmdTest1 = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblOffsetV1 = New System.Windows.Forms.Label()
        Me.lblSpanV1 = New System.Windows.Forms.Label()
        Me.lblOffsetC1 = New System.Windows.Forms.Label()
        Me.lblSpanC1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnStartCal1 = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdTest2 = New System.Windows.Forms.Button()
        Me.txtAOut2 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblOffsetV2 = New System.Windows.Forms.Label()
        Me.lblSpanV2 = New System.Windows.Forms.Label()
        Me.lblOffsetC2 = New System.Windows.Forms.Label()
        Me.lblSpanC2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(453, 220)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.lblOffsetV1)
        Me.TabPage1.Controls.Add(Me.lblSpanV1)
        Me.TabPage1.Controls.Add(Me.lblOffsetC1)
        Me.TabPage1.Controls.Add(Me.lblSpanC1)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.btnStartCal1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(445, 194)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Analog Input"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(342, 22)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(97, 100)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Offset Adjust"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(12, 26)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "Update"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Location = New System.Drawing.Point(12, 70)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(75, 20)
        Me.TextBox1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblInputEU)
        Me.GroupBox1.Controls.Add(Me.cmdTest1)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 121)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(315, 60)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "4-20 mA Output Test"
        '
        'lblInputEU
        '
        Me.lblInputEU.BackColor = System.Drawing.Color.White
        Me.lblInputEU.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInputEU.Location = New System.Drawing.Point(119, 20)
        Me.lblInputEU.Name = "lblInputEU"
        Me.lblInputEU.Size = New System.Drawing.Size(86, 22)
        Me.lblInputEU.TabIndex = 14
        '
        'cmdTest1
        '
        Me.cmdTest1.Location = New System.Drawing.Point(221, 20)
        Me.cmdTest1.Name = "cmdTest1"
        Me.cmdTest1.Size = New System.Drawing.Size(75, 23)
        Me.cmdTest1.TabIndex = 13
        Me.cmdTest1.Text = "Test"
        Me.cmdTest1.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Test Value [mA]:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(12, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 26)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Input"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(268, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Value"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(122, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Reading [Counts]"
        '
        'lblOffsetV1
        '
        Me.lblOffsetV1.BackColor = System.Drawing.Color.White
        Me.lblOffsetV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOffsetV1.Location = New System.Drawing.Point(248, 92)
        Me.lblOffsetV1.Name = "lblOffsetV1"
        Me.lblOffsetV1.Size = New System.Drawing.Size(79, 22)
        Me.lblOffsetV1.TabIndex = 7
        '
        'lblSpanV1
        '
        Me.lblSpanV1.BackColor = System.Drawing.Color.White
        Me.lblSpanV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSpanV1.Location = New System.Drawing.Point(248, 50)
        Me.lblSpanV1.Name = "lblSpanV1"
        Me.lblSpanV1.Size = New System.Drawing.Size(79, 22)
        Me.lblSpanV1.TabIndex = 6
        '
        'lblOffsetC1
        '
        Me.lblOffsetC1.BackColor = System.Drawing.Color.White
        Me.lblOffsetC1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOffsetC1.Location = New System.Drawing.Point(114, 92)
        Me.lblOffsetC1.Name = "lblOffsetC1"
        Me.lblOffsetC1.Size = New System.Drawing.Size(79, 22)
        Me.lblOffsetC1.TabIndex = 5
        '
        'lblSpanC1
        '
        Me.lblSpanC1.BackColor = System.Drawing.Color.White
        Me.lblSpanC1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSpanC1.Location = New System.Drawing.Point(114, 49)
        Me.lblSpanC1.Name = "lblSpanC1"
        Me.lblSpanC1.Size = New System.Drawing.Size(79, 22)
        Me.lblSpanC1.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 93)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "ADC Offset:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "ADC Span:"
        '
        'btnStartCal1
        '
        Me.btnStartCal1.Location = New System.Drawing.Point(327, 139)
        Me.btnStartCal1.Name = "btnStartCal1"
        Me.btnStartCal1.Size = New System.Drawing.Size(102, 32)
        Me.btnStartCal1.TabIndex = 0
        Me.btnStartCal1.Text = "Start Calibration"
        Me.btnStartCal1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.lblOffsetV2)
        Me.TabPage2.Controls.Add(Me.lblSpanV2)
        Me.TabPage2.Controls.Add(Me.lblOffsetC2)
        Me.TabPage2.Controls.Add(Me.lblSpanC2)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(445, 194)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Analog Output"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button4)
        Me.GroupBox4.Controls.Add(Me.TextBox2)
        Me.GroupBox4.Location = New System.Drawing.Point(342, 24)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(97, 100)
        Me.GroupBox4.TabIndex = 22
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Offset Adjust"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(12, 26)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 1
        Me.Button4.Text = "Update"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2.Location = New System.Drawing.Point(12, 70)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(75, 20)
        Me.TextBox2.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdTest2)
        Me.GroupBox2.Controls.Add(Me.txtAOut2)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 121)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(315, 60)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "4-20 mA Output Test"
        '
        'cmdTest2
        '
        Me.cmdTest2.Location = New System.Drawing.Point(226, 19)
        Me.cmdTest2.Name = "cmdTest2"
        Me.cmdTest2.Size = New System.Drawing.Size(75, 23)
        Me.cmdTest2.TabIndex = 13
        Me.cmdTest2.Text = "Test"
        Me.cmdTest2.UseVisualStyleBackColor = True
        '
        'txtAOut2
        '
        Me.txtAOut2.BackColor = System.Drawing.Color.White
        Me.txtAOut2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAOut2.Location = New System.Drawing.Point(113, 21)
        Me.txtAOut2.Name = "txtAOut2"
        Me.txtAOut2.Size = New System.Drawing.Size(79, 20)
        Me.txtAOut2.TabIndex = 11
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(16, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(85, 13)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Test Value [mA]:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(6, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 26)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Output"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(273, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Value"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(127, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Reading [mA]"
        '
        'lblOffsetV2
        '
        Me.lblOffsetV2.BackColor = System.Drawing.Color.White
        Me.lblOffsetV2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOffsetV2.Location = New System.Drawing.Point(253, 94)
        Me.lblOffsetV2.Name = "lblOffsetV2"
        Me.lblOffsetV2.Size = New System.Drawing.Size(79, 22)
        Me.lblOffsetV2.TabIndex = 17
        '
        'lblSpanV2
        '
        Me.lblSpanV2.BackColor = System.Drawing.Color.White
        Me.lblSpanV2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSpanV2.Location = New System.Drawing.Point(253, 52)
        Me.lblSpanV2.Name = "lblSpanV2"
        Me.lblSpanV2.Size = New System.Drawing.Size(79, 22)
        Me.lblSpanV2.TabIndex = 16
        '
        'lblOffsetC2
        '
        Me.lblOffsetC2.BackColor = System.Drawing.Color.White
        Me.lblOffsetC2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOffsetC2.Location = New System.Drawing.Point(119, 94)
        Me.lblOffsetC2.Name = "lblOffsetC2"
        Me.lblOffsetC2.Size = New System.Drawing.Size(79, 22)
        Me.lblOffsetC2.TabIndex = 15
        '
        'lblSpanC2
        '
        Me.lblSpanC2.BackColor = System.Drawing.Color.White
        Me.lblSpanC2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSpanC2.Location = New System.Drawing.Point(119, 51)
        Me.lblSpanC2.Name = "lblSpanC2"
        Me.lblSpanC2.Size = New System.Drawing.Size(79, 22)
        Me.lblSpanC2.TabIndex = 14
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(26, 95)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "DAC#2 Offset:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(26, 52)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(73, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "DAC#2 Span:"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(337, 156)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(97, 32)
        Me.Button2.TabIndex = 10
        Me.Button2.Text = "Start Calibration"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(16, 236)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(445, 14)
        Me.ProgressBar1.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(316, 256)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(129, 33)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Cancel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(90, 257)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(161, 26)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Please Wait..."
        '
        'Timer3
        '
        Me.Timer3.Interval = 500
        '
        'AnalogOutCalDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(477, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Name = "AnalogOutCalDialog"
        Me.Text = "Analog Input / Output Calibration"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblOffsetV1 As System.Windows.Forms.Label
    Friend WithEvents lblSpanV1 As System.Windows.Forms.Label
    Friend WithEvents lblOffsetC1 As System.Windows.Forms.Label
    Friend WithEvents lblSpanC1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnStartCal1 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblOffsetV2 As System.Windows.Forms.Label
    Friend WithEvents lblSpanV2 As System.Windows.Forms.Label
    Friend WithEvents lblOffsetC2 As System.Windows.Forms.Label
    Friend WithEvents lblSpanC2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdTest1 As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdTest2 As System.Windows.Forms.Button
    Friend WithEvents txtAOut2 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents lblInputEU As System.Windows.Forms.Label
End Class
