Imports System.IO
Imports System.IO.Ports

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reply time-out, in ticks of tmrTxQueue: a command that has had no reply after this many
    ''' ticks shows Rx_TimeOutComPortsMessage and lets the queue go on.
    ''' </summary>
    Const RxTimeOutTicks As Integer = 3
    ''' <summary>
    ''' The reads of one device whose replies fill the status bar and the table row. The last,
    ''' "t,2,s", ends the synchronization in Process_T_Message.
    ''' </summary>
    Private ReadOnly SyncCommands As String() = {"mr,1", "mr,130", "di", "u", "s", "a,s", "t,1,s", "t,2,s"}

    Friend RS232 As Boolean
    Friend RunPIupdateActive, RunAllPIupdateActive As Boolean
    Friend SyncCurrentActive, SyncAllActive As Boolean
    Friend CurDevIndexTmp As Integer
    Friend AllDev As Integer
    Friend AllDevSynchronized, AllPIallRead As Boolean
    Friend FAlarmStatusHold As String
    ''' <summary>
    ''' The last snapshot of the all-devices table, one tab-separated line a row.
    ''' </summary>
    Friend PITable As String()
    Private RxBuffer As String = ""
    Private RxWaitTicks As Integer
    Private PILogFile As String

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        DeviceNum = New Label(63) {}
        TagName = New Label(63) {}
        SetPoint = New TextBox(63) {}
        FlowRate = New Label(63) {}
        Totalizer = New Label(63) {}
        Totalizer2 = New Label(63) {}
        FlowAlarm = New Label(63) {}
        DiagEvents = New Label(63) {}
        Tot1OnOff = New Button(63) {}
        Tot2OnOff = New Button(63) {}
        AlmOnOff = New Button(63) {}
        Tot1Panel = New Panel(63) {}
        Tot2Panel = New Panel(63) {}
        AlmPanel = New Panel(63) {}
        AllPIDevIndexes = New Integer(63) {}
        myDeviceName = New String(63) {}
        For i As Integer = 0 To 63
            AllPIDevIndexes(i) = -1
            ComPorts.allGiDevices(i).RS485Address = Format(i + 1, "00")
            cmbDevNum.Items.Add(CStr(i + 1))
        Next
        cmbDevNum.SelectedIndex = 0

        UserPort1 = New ComPorts
        AddHandler ComPorts.UserInterfaceData, AddressOf AccessForm
        ComPorts.FindComPorts()
        If ComPorts.comPortExists Then
            cmbPort.Items.AddRange(ComPorts.myPortNames)
            AccessForm("DisplayStatus", "", Color.Black)
        Else
            AccessForm("DisplayStatus", ComPorts.noComPortsMessage, Color.Red)
        End If
        tmrTxQueue.Start()
    End Sub

    ''' <summary>
    ''' Choosing a port closes the one in use and opens the chosen one.
    ''' </summary>
    Private Sub cmbPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbPort.SelectedIndexChanged
        UserPort1.PreviousPort = UserPort1.SelectedPort
        UserPort1.SelectedPort = New SerialPort(cmbPort.Text, UserPort1.SavedBitRate, Parity.None, 8, StopBits.One)
        UserPort1.SelectedPort.Handshake = UserPort1.SavedHandshake
        UserPort1.SavedPortName = cmbPort.Text
        UserPort1.PortChanged = True
        UserPort1.PortOpen = UserPort1.OpenComPort()
        UserPort1.ReadyToTransmit = UserPort1.PortOpen
    End Sub

    Private Sub RS232ToolStripMenuItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RS232ToolStripMenuItem.CheckedChanged
        RS232 = RS232ToolStripMenuItem.Checked
        AccessForm("DisplayCurrentSettings", "", Color.Black)
    End Sub

    ''' <summary>
    ''' Handles ComPorts.UserInterfaceData on the UI thread; WriteCompleted raises it from a
    ''' thread-pool thread.
    ''' </summary>
    Friend Sub AccessForm(ByVal action As String, ByVal textToAdd As String, ByVal textColor As Color)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New AccessFormMarshalDelegate(AddressOf AccessForm), action, textToAdd, textColor)
            Exit Sub
        End If
        Select Case action
            Case "DisplayStatus"
                If Len(textToAdd) = 0 Then
                    If UserPort1.SelectedPort.IsOpen Then textToAdd = "Port open" Else textToAdd = "Port closed"
                End If
                ToolStripStatusLabel2.Text = textToAdd
                ToolStripStatusLabel2.ForeColor = textColor
            Case "DisplayCurrentSettings"
                ToolStripStatusLabel1.Text = UserPort1.SelectedPort.PortName & " " & UserPort1.SelectedPort.BaudRate & If(RS232, " RS-232", " RS-485")
            Case "AppendToReceiveCommandBufer"
                RxBuffer &= textToAdd
                ProcessRxBuffer()
            Case "AppendToMonitorTextBox"
                txtMonitor.AppendText(textToAdd.Replace(vbCr, vbCrLf))
            Case "DisplayTransmitedDataInTr"
                txtMonitor.AppendText(textToAdd & vbCrLf)
            Case "UpdateStatusLabel"
                ToolStripStatus_TQ.Text = "TQ: " & ComPorts.TxQueueTailIndex
        End Select
    End Sub

    ''' <summary>
    ''' Hands each whole reply, up to CR, to ProcessRxMessage; then the next command may go out.
    ''' </summary>
    Private Sub ProcessRxBuffer()
        Dim iEOC As Integer = InStr(RxBuffer, vbCr)
        Do While iEOC > 0
            Dim reply As String = Microsoft.VisualBasic.Left(RxBuffer, iEOC - 1)
            RxBuffer = Mid(RxBuffer, iEOC + 1)
            If Len(reply) > 0 Then
                UserPort1.ProcessRxMessage(reply)
                ReplyEnded()
            End If
            iEOC = InStr(RxBuffer, vbCr)
        Loop
    End Sub

    Private Sub ReplyEnded()
        RxWaitTicks = 0
        UserPort1.ReadyToTransmit = True
        ToolStripStatus_TQ.BackColor = SystemColors.Control
    End Sub

    ''' <summary>
    ''' Reads what has arrived (SerialPort.DataReceived is never raised under Mono), times out a
    ''' reply that does not come, and sends the head of the queue.
    ''' </summary>
    Private Sub tmrTxQueue_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrTxQueue.Tick
        If UserPort1.SelectedPort.IsOpen AndAlso UserPort1.SelectedPort.BytesToRead > 0 Then
            UserPort1.DataReceived(UserPort1.SelectedPort, Nothing)
        End If
        If UserPort1.ReadyToTransmit Then
            UserPort1.ProcessTxQueue()
        ElseIf UserPort1.PortOpen Then
            RxWaitTicks += 1
            If RxWaitTicks > RxTimeOutTicks Then RxTimeOut()
        End If
    End Sub

    Private Sub RxTimeOut()
        AccessForm("DisplayStatus", ComPorts.Rx_TimeOutComPortsMessage, Color.Red)
        ReplyEnded()
        If SyncAllActive Then
            ' The device is not on the bus: its other reads are dropped and the scan goes on.
            ComPorts.TxQueueTailIndex = 0
            tmrSincAll.Start()
        ElseIf SyncCurrentActive And ComPorts.TxQueueTailIndex = 0 Then
            SyncCurrentActive = False
            RunPIupdateActive = False
            MenuStrip1.Enabled = True
            ToolStrip1.Enabled = True
        ElseIf RunAllPIupdateActive Then
            ComPorts.allPiDevices(CurDevInd).AllPIErrorCounter += 1
            NextAllPIDevice()
        End If
    End Sub

    Private Sub StopReading()
        tmrPIRead.Stop()
        tmrAllPIRead.Stop()
        tmrSincAll.Stop()
        RunPIupdateActive = False
        RunAllPIupdateActive = False
        SyncCurrentActive = False
        SyncAllActive = False
        AllDevSynchronized = False
        MenuStrip1.Enabled = True
        ToolStrip1.Enabled = True
    End Sub

    Private Sub StopToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopToolStripMenuItem.Click
        StopReading()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Synchronizes the device chosen in the device number box, then polls it on tmrPIRead.
    ''' </summary>
    Private Sub ReadCurrentToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReadCurrentToolStripMenuItem.Click
        StopReading()
        CurDevInd = CInt(cmbDevNum.Text) - 1
        strCurrentAddress = ComPorts.allGiDevices(CurDevInd).RS485Address
        TotalPIDev = 1
        InitializeTableLayoutCurrent()
        btnPILogControl.Visible = False
        SyncCurrentActive = True
        RunPIupdateActive = True
        MenuStrip1.Enabled = False
        ToolStrip1.Enabled = False
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = SyncCommands.Length + 1
        ProgressBar1.Value = 1
        ProgressBar1.Step = 1
        ProgressBar1.Visible = True
        For Each command As String In SyncCommands
            ComPorts.SendComandToTxQueue(command)
        Next
    End Sub

    Private Sub tmrPIRead_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPIRead.Tick
        Dim alarm As String = ComPorts.allPiDevices(CurDevInd).FlowAlarmReading
        If ComPorts.TxQueueTailIndex = 0 Then ComPorts.SendComandToTxQueue("pi")
        myDeviceName(CurDevInd) = ComPorts.allGiDevices(CurDevInd).UserTagName
        TagName(0).Text = myDeviceName(CurDevInd)
        RefreshRow(0, CurDevInd)
        ' A change of the flow alarm reading is shown in the status bar until the next change.
        If alarm <> FAlarmStatusHold Then
            FAlarmStatusHold = alarm
            AccessForm("DisplayStatus", "Flow alarm reading: " & alarm, Color.Blue)
        End If
    End Sub

    ''' <summary>
    ''' The totalizer units that go with a device's flow units: "litr/min" gives "litr".
    ''' </summary>
    Friend Function GetTotalUnitsAllPI(ByVal devIndex As Integer) As String
        Dim units As String = ComPorts.allGiDevices(devIndex).VolFlowUnits
        Dim iSlash As Integer = InStr(units, "/")
        If iSlash > 0 Then Return Microsoft.VisualBasic.Left(units, iSlash - 1)
        Return units
    End Function

    Private Sub ReadAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReadAllToolStripMenuItem.Click
        SyncAllActiveDev()
    End Sub

    ''' <summary>
    ''' Scans every device address with the reads of SyncCommands. A device whose "t,2,s" reply
    ''' comes is ActuallyOnBus; one that does not answer is skipped after the time-out.
    ''' </summary>
    Friend Sub SyncAllActiveDev()
        StopReading()
        For i As Integer = 0 To 63
            ComPorts.allPiDevices(i).ActuallyOnBus = False
        Next
        CurDevIndexTmp = -1
        SyncAllActive = True
        MenuStrip1.Enabled = False
        ToolStrip1.Enabled = False
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 64
        ProgressBar1.Value = 0
        ProgressBar1.Step = 0
        ProgressBar1.Visible = True
        tmrSincAll.Start()
    End Sub

    Private Sub tmrSincAll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrSincAll.Tick
        tmrSincAll.Stop()
        CurDevIndexTmp += 1
        ProgressBar1.Value = CurDevIndexTmp
        If CurDevIndexTmp <= 63 And Not RS232 Then
            CurDevInd = CurDevIndexTmp
            strCurrentAddress = ComPorts.allGiDevices(CurDevInd).RS485Address
            For Each command As String In SyncCommands
                ComPorts.SendComandToTxQueue(command)
            Next
        Else
            AllSynchronized()
        End If
    End Sub

    ''' <summary>
    ''' Builds the table of the devices found on the bus and starts polling them in turn.
    ''' </summary>
    Private Sub AllSynchronized()
        SyncAllActive = False
        ProgressBar1.Visible = False
        MenuStrip1.Enabled = True
        ToolStrip1.Enabled = True
        TotalPIDev = 0
        For i As Integer = 0 To 63
            AllPIDevIndexes(i) = -1
            If ComPorts.allPiDevices(i).ActuallyOnBus Then
                AllPIDevIndexes(TotalPIDev) = i
                myDeviceName(i) = ComPorts.allGiDevices(i).UserTagName
                TotalPIDev += 1
            End If
        Next
        If TotalPIDev = 0 Then
            AccessForm("DisplayStatus", ComPorts.Rx_TimeOutComPortsMessage, Color.Red)
            Exit Sub
        End If
        AccessForm("DisplayStatus", "", Color.Black)
        GroupBox1.Text = "All Devices PI Data"
        InitializeTableLayout()
        btnPILogControl.Visible = True
        AllDev = 0
        CurDevInd = AllPIDevIndexes(0)
        strCurrentAddress = ComPorts.allGiDevices(CurDevInd).RS485Address
        AllDevSynchronized = True
        RunAllPIupdateActive = True
        tmrAllPIRead.Start()
    End Sub

    ''' <summary>
    ''' Queues a request that a row of the table has raised, then the poll of the next device;
    ''' Process_PI_Message starts the timer again once its reply is in.
    ''' </summary>
    Private Sub tmrAllPIRead_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAllPIRead.Tick
        tmrAllPIRead.Stop()
        If AllPISPRequest Then
            ComPorts.SendComandToTxQueue("s," & AllPI_SP_Value)
        ElseIf AllPI_TM1_Request Then
            ComPorts.SendComandToTxQueue("t,1," & AllPI_TM1_Value)
        ElseIf AllPI_TM2_Request Then
            ComPorts.SendComandToTxQueue("t,2," & AllPI_TM2_Value)
        ElseIf AllPI_Alm_Request Then
            ComPorts.SendComandToTxQueue("a," & AllPI_Alm_Value)
        End If
        ComPorts.SendComandToTxQueue("pi")
        If AllPIallRead And PILogFile IsNot Nothing Then
            AllPIallRead = False
            File.AppendAllText(PILogFile, DateTime.Now.ToString & vbCrLf & String.Join(vbCrLf, PITable) & vbCrLf)
        End If
    End Sub

    Private Sub NextAllPIDevice()
        If AllDev < TotalPIDev - 1 Then AllDev += 1 Else AllDev = 0
        CurDevInd = AllPIDevIndexes(AllDev)
        strCurrentAddress = ComPorts.allGiDevices(CurDevInd).RS485Address
        tmrAllPIRead.Start()
    End Sub

    ''' <summary>
    ''' Refreshes the rows of the all-devices table from allPiDevices and returns them as text,
    ''' one tab-separated line a row. A set point box that has the focus is left as typed.
    ''' </summary>
    Friend Function GetAllPITable() As String()
        Dim rows(TotalPIDev - 1) As String
        For row As Integer = 0 To TotalPIDev - 1
            Dim devIndex As Integer = AllPIDevIndexes(row)
            RefreshRow(row, devIndex)
            If Not SetPoint(row).Focused Then SetPoint(row).Text = ComPorts.allPiDevices(devIndex).SetPoint
            rows(row) = String.Join(vbTab, New String() {DeviceNum(row).Text, TagName(row).Text, SetPoint(row).Text, FlowRate(row).Text, Totalizer(row).Text, Totalizer2(row).Text, FlowAlarm(row).Text, DiagEvents(row).Text})
        Next
        Return rows
    End Function

    ''' <summary>
    ''' Takes the old rows out of the table before it is built again. They are disposed, and their
    ''' tool tips dropped, so their handles do not pile up.
    ''' </summary>
    Private Sub ClearTableLayout()
        toolTip1.RemoveAll()
        Do While TableLayoutPanel1.Controls.Count > 0
            TableLayoutPanel1.Controls(0).Dispose()
        Loop
    End Sub

    ''' <summary>
    ''' Shows a device's latest process info in a row of the table.
    ''' </summary>
    Private Sub RefreshRow(ByVal row As Integer, ByVal devIndex As Integer)
        FlowRate(row).Text = ComPorts.allPiDevices(devIndex).VolFlow & " " & ComPorts.allGiDevices(devIndex).VolFlowUnits
        Totalizer(row).Text = ComPorts.allPiDevices(devIndex).Total1Reading & " " & GetTotalUnitsAllPI(devIndex)
        Totalizer2(row).Text = ComPorts.allPiDevices(devIndex).Total2Reading & " " & GetTotalUnitsAllPI(devIndex)
        FlowAlarm(row).Text = ComPorts.allPiDevices(devIndex).FlowAlarmReading
        DiagEvents(row).Text = ComPorts.allPiDevices(devIndex).DiagnosticEventReg
    End Sub

    ''' <summary>
    ''' Switches the log of the all-devices table on and off; while it is on, each full round of
    ''' the devices is appended to a new file in the current folder.
    ''' </summary>
    Private Sub btnPILogControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPILogControl.Click
        If PILogFile Is Nothing Then
            PILogFile = Path.GetFullPath("PILog_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".txt")
            btnPILogControl.Text = "Stop PI Log"
            AccessForm("DisplayStatus", "PI log: " & PILogFile, Color.Black)
        Else
            PILogFile = Nothing
            btnPILogControl.Text = "Start PI Log"
        End If
    End Sub

    Private Sub DeviceSettingsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeviceSettingsToolStripMenuItem.Click
        MeterSettingsDialog.Show()
    End Sub

    Private Sub AnalogCalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AnalogCalToolStripMenuItem.Click
        If Not AnalogOutCalDialog.Visible Then AnalogOutCalDialog.Dispose()
        AnalogOutCalDialog.Show()
    End Sub

    Private Sub LinTableToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinTableToolStripMenuItem.Click
        LTCalibration.Show()
    End Sub

    Private Sub EventsLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EventsLogToolStripMenuItem.Click
        If Not EL_FromEE.Visible Then EL_FromEE.Dispose()
        EL_FromEE.Show()
    End Sub
End Class
