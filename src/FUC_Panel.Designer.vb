Partial Class FUC_Panel
    Inherits TaskPanelBase

    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox3P As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3T As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox2P As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2T As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FUC_Panel))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox2P = New System.Windows.Forms.TextBox()
        Me.TextBox2T = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox3P = New System.Windows.Forms.TextBox()
        Me.TextBox3T = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DescriptionTextBox.Size = New System.Drawing.Size(361, 69)
        Me.DescriptionTextBox.Text = resources.GetString("DescriptionTextBox.Text")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.TextBox3P)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.TextBox3T)
        Me.GroupBox2.Controls.Add(Me.TextBox2P)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.TextBox2T)
        Me.GroupBox2.Text = "General Settings"
        Me.GroupBox2.Controls.SetChildIndex(Me.TextBox2T, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.GroupBox3, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.TextBox2P, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.TextBox3T, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.ExececuteMethodButton, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.Label8, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.Label12, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.TextBox3P, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.ResetValuesButton, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.Label7, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.Label1, 0)
        Me.GroupBox2.Controls.SetChildIndex(Me.Label2, 0)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Location = New System.Drawing.Point(26, 28)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(135, 83)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Device Function: "
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(18, 54)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(94, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Flow Controller"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(18, 28)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(77, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Flow Meter"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(78, 177)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(102, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Flowing Fluid Name:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(179, 84)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Saved Set Point:"
        '
        'TextBox2P
        '
        Me.TextBox2P.BackColor = System.Drawing.Color.White
        Me.TextBox2P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2P.Location = New System.Drawing.Point(198, 137)
        Me.TextBox2P.MaxLength = 20
        Me.TextBox2P.Name = "TextBox2P"
        Me.TextBox2P.Size = New System.Drawing.Size(135, 20)
        Me.TextBox2P.TabIndex = 1
        '
        'TextBox2T
        '
        Me.TextBox2T.BackColor = System.Drawing.Color.White
        Me.TextBox2T.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2T.Location = New System.Drawing.Point(198, 214)
        Me.TextBox2T.MaxLength = 20
        Me.TextBox2T.Name = "TextBox2T"
        Me.TextBox2T.Size = New System.Drawing.Size(135, 20)
        Me.TextBox2T.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(95, 140)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "User Tag Name:"
        '
        'TextBox3P
        '
        Me.TextBox3P.BackColor = System.Drawing.Color.White
        Me.TextBox3P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox3P.Location = New System.Drawing.Point(272, 81)
        Me.TextBox3P.Name = "TextBox3P"
        Me.TextBox3P.Size = New System.Drawing.Size(61, 20)
        Me.TextBox3P.TabIndex = 1
        '
        'TextBox3T
        '
        Me.TextBox3T.BackColor = System.Drawing.Color.White
        Me.TextBox3T.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox3T.Location = New System.Drawing.Point(198, 174)
        Me.TextBox3T.MaxLength = 20
        Me.TextBox3T.Name = "TextBox3T"
        Me.TextBox3T.Size = New System.Drawing.Size(135, 20)
        Me.TextBox3T.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 217)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(146, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Mated Device Serial Number:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(339, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "%FS"
        '
        'FUC_Panel
        '
        Me.Name = "FUC_Panel"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
