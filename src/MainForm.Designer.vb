<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("File")
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Exit")
        Me.DevicesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Devices")
        Me.ReadCurrentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Read Current Device")
        Me.ReadAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Read All Devices")
        Me.StopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Stop Reading")
        Me.GasMixtureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Gas Mixture")
        Me.RS232ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("RS-232 Mode")
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Settings")
        Me.DeviceSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Device Settings...")
        Me.AnalogCalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Analog I/O Calibration...")
        Me.LinTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Linearization Table...")
        Me.EventsLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Events Log...")
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel("Port:")
        Me.cmbPort = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel("Device Number:")
        Me.cmbDevNum = New System.Windows.Forms.ToolStripComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatus_TQ = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel10 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel12 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel13 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel14 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel15 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel11 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnPILogControl = New System.Windows.Forms.Button()
        Me.txtMonitor = New System.Windows.Forms.TextBox()
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrTxQueue = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPIRead = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAllPIRead = New System.Windows.Forms.Timer(Me.components)
        Me.tmrSincAll = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.RS232ToolStripMenuItem.CheckOnClick = True
        Me.DevicesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReadCurrentToolStripMenuItem, Me.ReadAllToolStripMenuItem, Me.StopToolStripMenuItem, Me.GasMixtureToolStripMenuItem, Me.RS232ToolStripMenuItem})
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeviceSettingsToolStripMenuItem, Me.AnalogCalToolStripMenuItem, Me.LinTableToolStripMenuItem, Me.EventsLogToolStripMenuItem})
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.DevicesToolStripMenuItem, Me.SettingsToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.cmbPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPort.Size = New System.Drawing.Size(140, 25)
        Me.cmbDevNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevNum.Size = New System.Drawing.Size(60, 25)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cmbPort, Me.ToolStripLabel2, Me.cmbDevNum})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.TabIndex = 1
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatus_TQ, Me.ToolStripStatusLabel6, Me.ToolStripStatusLabel10, Me.ToolStripStatusLabel12, Me.ToolStripStatusLabel13, Me.ToolStripStatusLabel14, Me.ToolStripStatusLabel15, Me.ToolStripStatusLabel11})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.TabIndex = 2
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 56)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(835, 12)
        Me.ProgressBar1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Controls.Add(Me.btnPILogControl)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 72)
        Me.GroupBox1.MinimumSize = New System.Drawing.Size(880, 60)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Text = "PI Data"
        Me.GroupBox1.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(14, 20)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'btnPILogControl
        '
        Me.btnPILogControl.Location = New System.Drawing.Point(14, 60)
        Me.btnPILogControl.Name = "btnPILogControl"
        Me.btnPILogControl.Size = New System.Drawing.Size(120, 23)
        Me.btnPILogControl.Text = "Start PI Log"
        Me.btnPILogControl.Visible = False
        '
        'txtMonitor
        '
        Me.txtMonitor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtMonitor.Multiline = True
        Me.txtMonitor.Name = "txtMonitor"
        Me.txtMonitor.ReadOnly = True
        Me.txtMonitor.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMonitor.Size = New System.Drawing.Size(900, 90)
        Me.txtMonitor.TabStop = False
        '
        'timers
        '
        Me.tmrTxQueue.Interval = 200
        Me.tmrPIRead.Interval = 1000
        Me.tmrAllPIRead.Interval = 500
        Me.tmrSincAll.Interval = 100
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1040, 480)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.txtMonitor)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainForm"
        Me.Text = "TalvoNex"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DevicesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadCurrentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GasMixtureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RS232ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnalogCalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EventsLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbPort As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbDevNum As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatus_TQ As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel10 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel11 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel12 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel13 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel14 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel15 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnPILogControl As System.Windows.Forms.Button
    Friend WithEvents txtMonitor As System.Windows.Forms.TextBox
    Friend WithEvents tmrTxQueue As System.Windows.Forms.Timer
    Friend WithEvents tmrPIRead As System.Windows.Forms.Timer
    Friend WithEvents tmrAllPIRead As System.Windows.Forms.Timer
    Friend WithEvents tmrSincAll As System.Windows.Forms.Timer
End Class
