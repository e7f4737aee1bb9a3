''' <summary>
''' Shows an 11-row linearization table for the current device, fills it by queuing memory-read
''' commands, lets the user edit one row at a time and write it back, and then keeps polling a live
''' flow reading. Each time the form is shown, the table is rebuilt and the even addresses 118 down
''' to 98 are queued. The first Timer1 tick then queues the odd addresses 119 down to 99 and
''' switches to sending "pi" every second. A click on a row's radio button sets ActiveTBIndex, and
''' the key handlers use it to pick both the text box and the memory address. Hiding or closing the
''' form stops the timer.
''' </summary>
Public Class LTCalibration
    Friend LTFormCompLoaded As Boolean = False
    ''' <summary>
    ''' Arrays declared with (11) hold 12 elements, indices 0 to 11, but the table only uses indices
    ''' 0 to 10.
    ''' </summary>
    Friend labels(11) As Label
    Friend lblDescr(11) As Label
    Friend chkMask(11) As CheckBox
    Friend rdButton(11) As RadioButton
    Friend txtPFS(11) As TextBox
    Friend txtFreqVal(11) As TextBox
    ''' <summary>
    ''' Chooses the Timer1_Tick branch: False until the first tick has queued the odd-address reads.
    ''' </summary>
    Friend EELoaded As Boolean = False
    ''' <summary>
    ''' Next odd address to read. GetLinTable sets it to 119, and each of the 11 reads lowers it by
    ''' 2, leaving 97.
    ''' </summary>
    Friend EEMemInd As Integer
    Friend EELoadActive As Boolean = False
    Friend PFS(11) As String
    Friend FValue(11) As String
    ''' <summary>
    ''' The row whose boxes are enabled. RadioButton_Click sets it, and it stays 0 until the first
    ''' click.
    ''' </summary>
    Friend ActiveTBIndex As Integer
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Stopping before hiding keeps "pi" polling from running while the form is out of sight.
        Timer1.Stop()
        Timer1.Enabled = False
        EELoadActive = False
        ' Hiding keeps this instance. The table is read again, and the timer restarted, each time
        ' it is shown.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' All radio buttons share one panel, so only one stays checked. Only that row's boxes are
    ''' enabled and yellow, and every other row is disabled and white.
    ''' </summary>
    Friend Sub RadioButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        For indx As Byte = 0 To 10
            If (rdButton(indx).Checked) Then
                ' Rows 0 and 10 are highlighted but keep their %F.S. box disabled, so only their
                ' adjusted value can be edited.
                If ((indx <> 0) And (indx <> 10)) Then
                    txtPFS(indx).Enabled = True
                End If
                txtPFS(indx).BackColor = Color.Yellow
                txtFreqVal(indx).Enabled = True
                txtFreqVal(indx).BackColor = Color.Yellow
                ActiveTBIndex = indx
            Else
                txtPFS(indx).Enabled = False
                txtPFS(indx).BackColor = Color.White
                txtFreqVal(indx).Enabled = False
                txtFreqVal(indx).BackColor = Color.White
            End If
        Next
    End Sub

    ''' <summary>
    ''' Digits, backspace (8) and period (46) reach the box. Enter writes the active row, and any
    ''' other key is swallowed.
    ''' </summary>
    Friend Sub PFSTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Integer = Asc(e.KeyChar)
        Dim memAddr As Integer
        If Not IsNumeric(Chr(key)) And key <> 8 And key <> 46 Then
            If key = System.Windows.Forms.Keys.Enter Then
                'First validate input value
                If ((Val(txtPFS(ActiveTBIndex).Text) >= 0.0) And (Val(txtPFS(ActiveTBIndex).Text) <= 100.0)) Then
                    ' Table points are interleaved in device memory. Each row's %F.S. sits at an
                    ' even address from 118 (row 0) down to 98 (row 10), so row 3 is 112. The
                    ' device takes fractions, so 50 is sent as 0.5, with a point in any culture.
                    memAddr = 118 - ActiveTBIndex * 2
                    ' For rows 0 to 10 the address always falls in 98..118, so this guard passes
                    ' for every row a radio button can select.
                    If ((memAddr >= 98) And (memAddr <= 118)) Then
                        SendComandToTxQueue("mw," + memAddr.ToString + "," + (Val(txtPFS(ActiveTBIndex).Text) / 100.0).ToString("#0.0#####", Globalization.CultureInfo.InvariantCulture))
                    End If
                Else
                    MessageBox.Show("PFS Value is out of the range [0-100.0] %F.S.: " + txtPFS(ActiveTBIndex).Text + vbCrLf + "Please correct settings and try again!")
                End If

            Else
                ' Zero marks the key to be discarded below.
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Works like the %F.S. handler, but the limit is 110 and the value goes to the odd address 119
    ''' - 2*row. For example, row 3 goes to 113, and 105 is sent as "mw,113,1.05".
    ''' </summary>
    Friend Sub FreqTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Integer = Asc(e.KeyChar)
        Dim memAddr As Integer
        If Not IsNumeric(Chr(key)) And key <> 8 And key <> 46 Then
            If key = System.Windows.Forms.Keys.Enter Then
                If ((Val(txtFreqVal(ActiveTBIndex).Text) >= 0.0) And (Val(txtFreqVal(ActiveTBIndex).Text) <= 110.0)) Then
                    memAddr = 119 - ActiveTBIndex * 2
                    If ((memAddr >= 99) And (memAddr <= 119)) Then
                        SendComandToTxQueue("mw," + memAddr.ToString + "," + (Val(txtFreqVal(ActiveTBIndex).Text) / 100.0).ToString("#0.0#####", Globalization.CultureInfo.InvariantCulture))
                    End If
                Else
                    MessageBox.Show("Adjusted PFS Value is out of the range [0-110.0] %F.S.: " + txtFreqVal(ActiveTBIndex).Text + vbCrLf + "Please correct settings and try again!")
                End If
            Else
                key = 0
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Despite its name, this runs on every visibility change and returns at once when the form is
    ''' hidden. Clearing EELoaded makes the next tick read the odd half again, and start/stop stays
    ''' disabled until that tick.
    ''' </summary>
    Private Sub LTCalibration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Dim iBlank As Integer
        Dim initVolUnits As String
        If Not Visible Then Exit Sub
        EELoaded = False
        EELoadActive = True
        cmdStartStop.Text = "Stop Update"
        cmdStartStop.Enabled = False
        ' The rows must exist before the reads are queued, and each show replaces the previous
        ' rows with new controls.
        InitializeTable()
        GetLinTable()
        ' Filled only once, because the same instance is hidden and shown again.
        If (cmbVolUnits.Items.Count = 0) Then
            cmbVolUnits.Items.AddRange(New Object() {"%FS", "ml/sec", "ml/min", "ml/hr", "ml/day", "litr/sec", "litr/min", "litr/hr", "litr/day", "m^3/sec", "m^3/min", "m^3/hr", "m^3/day", "f^3/sec", "f^3/min", "f^3/hr", "f^3/day", "gal/sec", "gal/min", "gal/hr", "gal/day", "gram/sec", "gram/min", "gram/hr", "gram/day", "kg/sec", "kg/min", "kg/hr", "kg/day", "lb/sec", "lb/min", "lb/hr", "lb/day", "Mton/min", "Mton/hr", "Igal/sec", "Igal/min", "Igal/hr", "Igal/day", "MilL/min", "MilL/hr", "MilL/day", "bbl/sec", "bbl/min", "bbl/hr", "bbl/day", "USER"})
        End If

        If Len(allGiDevices(MainForm.CurDevInd).VolFlowUnits) > 0 Then

            initVolUnits = allGiDevices(MainForm.CurDevInd).VolFlowUnits

            ' Removes every blank from the device's unit text so it can match a list entry, so "ml
            ' / min" becomes "ml/min". InStr returns 0 when no blank is left, which ends the loop.
            Do
                iBlank = InStr(initVolUnits, " ")
                If iBlank Then
                    initVolUnits = Strings.Left(initVolUnits, iBlank - 1) & Mid(initVolUnits, iBlank + 1)
                End If
            Loop While iBlank

            cmbVolUnits.SelectedItem = initVolUnits
            lblEU.Text = initVolUnits
        Else
            cmbVolUnits.SelectedItem = "%FS "
            lblEU.Text = "%FS "
        End If

    End Sub
    ''' <summary>
    ''' Creates the 11 rows of the table: the row's choice button, its %F.S. point, its adjusted
    ''' value and the EE addresses that hold the two.
    ''' </summary>
    Private Sub InitializeTable()
        ' Layout is deferred until all 44 controls are placed.
        TableLayoutPanel1.SuspendLayout()
        TableLayoutPanel1.Controls.Clear()
        For indx As Integer = 0 To 10
            rdButton(indx) = New RadioButton
            rdButton(indx).AutoSize = True
            AddHandler rdButton(indx).Click, AddressOf RadioButton_Click
            txtPFS(indx) = New TextBox
            txtPFS(indx).Enabled = False
            AddHandler txtPFS(indx).KeyPress, AddressOf PFSTextBox_KeyPress
            txtFreqVal(indx) = New TextBox
            txtFreqVal(indx).Enabled = False
            AddHandler txtFreqVal(indx).KeyPress, AddressOf FreqTextBox_KeyPress
            labels(indx) = New Label
            labels(indx).AutoSize = True
            ' Shows the row's address pair, for example "112/113" for row 3.
            labels(indx).Text = (118 - indx * 2) & "/" & (119 - indx * 2)
            ' Columns 0 to 3 hold the choice button, the %F.S. point, the adjusted value and the
            ' address label, one row per index.
            TableLayoutPanel1.Controls.Add(rdButton(indx), 0, indx)
            TableLayoutPanel1.Controls.Add(txtPFS(indx), 1, indx)
            TableLayoutPanel1.Controls.Add(txtFreqVal(indx), 2, indx)
            TableLayoutPanel1.Controls.Add(labels(indx), 3, indx)
        Next
        TableLayoutPanel1.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Only queues the even-address reads and starts the timer, and it always returns 0. The
    ''' progress bar's 22 steps match the 11 even plus 11 odd addresses.
    ''' </summary>
    Friend Function GetLinTable() As Integer
        Dim errCode As Integer = 0
        Dim indx As Integer
        Dim memAddr As Integer = 118
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = 22
        ProgressBar1.Value = 1
        ProgressBar1.Step = 1
        lblEU.Text = allGiDevices(MainForm.CurDevInd).VolFlowUnits
        For indx = 0 To 10
            SendComandToTxQueue("mr," + memAddr.ToString)
            memAddr = memAddr - 2
        Next
        ' The odd half waits for the first tick, 1.5 s later.
        EEMemInd = 119
        Timer1.Interval = 1500
        Timer1.Start()

        Return errCode
    End Function

    ''' <summary>
    ''' The first tick queues the 11 odd reads, sets EELoaded, enables start/stop and moves to a 1 s
    ''' interval. Later ticks queue "pi" and show the stored VolFlow of the current device.
    ''' Restarting the timer at the end counts the next interval from there.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim indx As Integer
        If (EELoaded = False) Then
            Timer1.Stop()
            For indx = 0 To 10
                SendComandToTxQueue("mr," + EEMemInd.ToString)
                EEMemInd = EEMemInd - 2
            Next
            EELoaded = True
            Timer1.Interval = 1000
            Timer1.Start()
            cmdStartStop.Enabled = True
        Else
            Timer1.Stop()

            SendComandToTxQueue("pi")
            TextBox1.Text = allPiDevices(MainForm.CurDevInd).VolFlow
            Timer1.Start()
        End If

    End Sub

    ''' <summary>
    ''' Sends "u," plus the chosen unit only when it differs from the device's current unit, so the
    ''' load handler's own selection of that unit sends nothing. None of the list entries contains a
    ''' blank, so the items from the load handler take the else branch.
    ''' </summary>
    Private Sub cmbVolUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbVolUnits.SelectedIndexChanged
        Dim i As Integer
        Dim volUnitsText As String
        Dim srchVar = " "

        If (cmbVolUnits.SelectedIndex >= 0) Then
            If (cmbVolUnits.SelectedItem.ToString <> allGiDevices(MainForm.CurDevInd).VolFlowUnits) Then
                i = InStr(cmbVolUnits.SelectedItem.ToString, srchVar)
                If (i > 0) Then
                    volUnitsText = Strings.Left(cmbVolUnits.SelectedItem.ToString, i - 1)
                    SendComandToTxQueue("u," + cmbVolUnits.SelectedItem.ToString)
                    lblEU.Text = volUnitsText
                Else
                    SendComandToTxQueue("u," + cmbVolUnits.SelectedItem.ToString)
                    lblEU.Text = cmbVolUnits.SelectedItem.ToString
                End If
            End If
        End If
    End Sub

    Private Sub cmbVolUnitsConditions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Fires on both check and uncheck, so every change of state sends one "sc,l," command.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Dim linStateString As String

        If (RadioButton1.Checked) Then
            linStateString = "E" ' Linearizer State TIONGX
        Else
            linStateString = "D" ' Linearizer State TIONGX
        End If

        SendComandToTxQueue("sc,l," + linStateString)   'Enable / Disable Customer Linearization
    End Sub

    ''' <summary>
    ''' Toggles according to the caption, which each show resets to "Stop Update". The button stays
    ''' disabled until the odd half has been queued.
    ''' </summary>
    Private Sub cmdStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartStop.Click
        If (cmdStartStop.Text = "Stop Update") Then
            cmdStartStop.Text = "Start Update"
            Timer1.Stop()
        Else
            cmdStartStop.Text = "Stop Update"
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same cleanup as Button1, so no tick runs after the form closes.
    ''' </summary>
    Private Sub LTCalibration_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Timer1.Stop()
        Timer1.Enabled = False
        EELoadActive = False
    End Sub
End Class
