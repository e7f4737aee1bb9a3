Imports System.IO

''' <summary>
''' Jobs 1 to 10: the main window against the device stand-in.
''' </summary>
<Collection("Program")>
Public Class MainWindowTests
    Inherits ProgramTests

    Public Sub New(ByVal bench As Bench)
        MyBase.New(bench)
    End Sub

    <Fact>
    Public Sub StartShowsTheWindowAndOffersTheFoundPorts()
        Assert.True(Bench.Ui(Function() Form.MenuStrip1.Visible And Form.ToolStrip1.Visible And Form.StatusStrip1.Visible))
        ' The socat link that Bench creates must be among the ports found at start.
        Assert.Contains(Bench.PortName, Bench.Ui(Function() Form.cmbPort.Items.Cast(Of String)().ToList()))
        Assert.Equal(64, Bench.Ui(Function() Form.cmbDevNum.Items.Count))
    End Sub

    <Fact>
    Public Sub ChoosingThePortOpensIt()
        Bench.Connect()
        Assert.True(Bench.Ui(Function() Form.UserPort1.SelectedPort.IsOpen))
        ' Shows 9600 baud and RS-485, because Connect unchecks RS-232 mode before choosing the
        ' port.
        Assert.Equal(Bench.PortName & " 9600 RS-485", Bench.Ui(Function() Form.ToolStripStatusLabel1.Text))
    End Sub

    <Fact>
    Public Sub Rs232ModeSendsAndReadsWithoutAddress()
        Bench.Connect()
        Bench.Ui(Sub()
                     Form.RS232ToolStripMenuItem.PerformClick()
                     Form.ToolStripStatusLabel10.Text = ""
                     ComPorts.SendComandToTxQueue("di")
                 End Sub)
        Bench.WaitFor(Function() Form.ToolStripStatusLabel10.Text = "Function: C", "the bare DI reply")
        ' The monitor shows the bare command followed by a reply with no "!01," prefix.
        Assert.Contains("di" & vbCrLf & "DI:", Bench.Ui(Function() Form.txtMonitor.Text))
        ' Clicks again to leave RS-232 mode for later tests.
        Bench.Ui(Sub() Form.RS232ToolStripMenuItem.PerformClick())
    End Sub

    <Fact>
    Public Sub ReadCurrentDeviceFillsStatusBarAndRow()
        Bench.ReadCurrent(2)
        ' The device number 2 becomes the two-digit address "02".
        Assert.Equal("02", Bench.Ui(Function() Form.strCurrentAddress))
        Assert.StartsWith("S/N: TNX", Bench.Ui(Function() Form.ToolStripStatusLabel6.Text))
        Assert.Equal("FS: 100.0 L/min", Bench.Ui(Function() Form.ToolStripStatusLabel12.Text))
        Bench.WaitFor(Function() Form.FlowRate(0).Text.EndsWith(" litr/min") And Form.TagName(0).Text = "FIC-02", "the polled row")
        Assert.Equal("Controller PI Data", Bench.Ui(Function() Form.GroupBox1.Text))
    End Sub

    <Fact>
    Public Sub RepliesAreSplitAtCarriageReturn()
        Bench.Connect()
        Dim stored As New List(Of String)
        Bench.Ui(Sub()
                     Form.CurDevInd = 0
                     ' Prepares the form for an S reply, then feeds fragments: "!01,S:1" has no CR
                     ' and must not be stored; "2.5" CR completes "!01,S:12.5" and starts
                     ' "!01,S:", which "7" CR completes as 7.
                     Form.UserPort1.GetTxCommandInfo("s")
                     Form.AccessForm("AppendToReceiveCommandBufer", "!01,S:1", Color.Black)
                     stored.Add(ComPorts.allGiDevices(0).SavedSetPoint)
                     Form.AccessForm("AppendToReceiveCommandBufer", "2.5" & vbCr & "!01,S:", Color.Black)
                     stored.Add(ComPorts.allGiDevices(0).SavedSetPoint)
                     Form.AccessForm("AppendToReceiveCommandBufer", "7" & vbCr, Color.Black)
                     stored.Add(ComPorts.allGiDevices(0).SavedSetPoint)
                 End Sub)
        Assert.NotEqual("1", stored(0))
        Assert.Equal({"12.5", "7"}, stored.Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub DeviceThatDoesNotAnswerTimesOutAndTheQueueGoesOn()
        Bench.Connect()
        Bench.Ui(Sub()
                     Form.cmbDevNum.SelectedItem = "9"
                     Form.ReadCurrentToolStripMenuItem.PerformClick()
                 End Sub)
        Bench.WaitFor(Function() Not Form.SyncCurrentActive And Form.MenuStrip1.Enabled, "the end of the failed sync", 60)
        Assert.Equal(ComPorts.Rx_TimeOutComPortsMessage, Bench.Ui(Function() Form.ToolStripStatusLabel2.Text))
        ' After the timeout the queue is emptied rather than left blocked.
        Assert.Equal(0, ComPorts.TxQueueTailIndex)
    End Sub

    <Fact>
    Public Sub CurrentSetPointIsSentOnEnterAndLettersAreSwallowed()
        Bench.ReadCurrent(1)
        Dim letter As New KeyPressEventArgs("x"c)
        Bench.Ui(Sub()
                     ' The letter's event is kept so that Handled can be checked afterwards.
                     Form.SetPText_KeyPressCurrent(Form.SetPoint(0), letter)
                     Form.SetPoint(0).Text = "62"
                     Form.SetPText_KeyPressCurrent(Form.SetPoint(0), New KeyPressEventArgs(ChrW(13)))
                 End Sub)
        Assert.True(letter.Handled)
        ' The device returns the set point with three decimals.
        Bench.WaitFor(Function() ComPorts.allGiDevices(0).SavedSetPoint = "62.000", "the S reply")
        Bench.WaitFor(Function() Form.FlowRate(0).Text = "62.000 litr/min", "the flow following the set point")
    End Sub

    <Fact>
    Public Sub CurrentSwitchesFollowTheReplies()
        Bench.ReadCurrent(1)
        Dim before As String = Bench.Ui(Function() Form.Tot2OnOff(0).Text)
        ' The switch may be in either state from earlier tests, so the expected text is the other
        ' one.
        Dim after As String = If(before = "D", "E", "D")
        Bench.Ui(Sub() Form.Tot2OnOff(0).PerformClick())
        Bench.WaitFor(Function() Form.Tot2OnOff(0).Text = after, "the T2 reply")
        ' "D" is shown red and "E" green-yellow.
        Assert.Equal(If(after = "D", Color.Red, Color.GreenYellow), Bench.Ui(Function() Form.Tot2OnOff(0).BackColor))
        Bench.Ui(Sub() Form.AlmOnOff(0).PerformClick())
        ' Also waits for an empty queue, so the A reply has been taken before T2 is switched back.
        Bench.WaitFor(Function() ComPorts.allGiDevices(0).FlowAlarmMode = If(Bench.Ui(Function() Form.AlmOnOff(0).Text) = "D", "D", "E") And ComPorts.TxQueueTailIndex = 0, "the A reply")
        Bench.Ui(Sub() Form.Tot2OnOff(0).PerformClick())
        Bench.WaitFor(Function() Form.Tot2OnOff(0).Text = before, "the T2 reply back")
    End Sub

    <Fact>
    Public Sub ReadAllDevicesFindsTheDevicesOnTheBus()
        Bench.ReadAll()
        ' Three devices are found at indexes 0, 1 and 4, one less than addresses 01, 02 and 05.
        Assert.Equal(3, Bench.Ui(Function() Form.TotalPIDev))
        Assert.Equal({0, 1, 4}, Bench.Ui(Function() MainForm.AllPIDevIndexes.Take(3).ToArray()))
        ' Index 2 (address 03) is not on the bus.
        Assert.False(ComPorts.allPiDevices(2).ActuallyOnBus)
        Bench.WaitFor(Function() Form.AllPIallRead Or Form.PITable IsNot Nothing AndAlso Form.PITable.Length = 3, "a round of the devices")
        Bench.WaitFor(Function() Form.TagName(2).Text = "FIC-05" And Form.FlowRate(2).Text.EndsWith("litr/min"), "the rows")
        Assert.StartsWith("5" & vbTab & "FIC-05", Bench.Ui(Function() Form.GetAllPITable()(2)))
    End Sub

    <Fact>
    Public Sub AllDevicesSetPointGoesToTheRowsDevice()
        Bench.ReadAll()
        Bench.Ui(Sub()
                     ' Focus on row 1's set point makes the Enter below address that row's device,
                     ' 02.
                     Form.ActiveControl = Form.SetPoint(1)
                     Form.SetPoint(1).Text = "30"
                     Form.SetPText_KeyPress(Form.SetPoint(1), New KeyPressEventArgs(ChrW(13)))
                 End Sub)
        Assert.Equal("02", Bench.Ui(Function() Form.strAllPI_SP_Address))
        Bench.WaitFor(Function() Not Form.AllPISPRequest, "the S reply")
        Assert.Equal("30.000", ComPorts.allPiDevices(1).SetPoint)
        Bench.Ui(Sub() Form.ActiveControl = Form.btnPILogControl)
        Bench.WaitFor(Function() Form.FlowRate(1).Text = "30.000 litr/min", "device 2's flow at its new set point")
        ' Row 0's flow must not have followed device 2's set point.
        Assert.NotEqual("30.000 litr/min", Bench.Ui(Function() Form.FlowRate(0).Text))
    End Sub

    <Fact>
    Public Sub AllDevicesSwitchRecoloursTheRowsButton()
        Bench.ReadAll()
        Dim before As String = Bench.Ui(Function() Form.AlmOnOff(2).Text)
        Dim after As String = If(before = "D", "E", "D")
        Bench.Ui(Sub()
                     ' Row 2 is address 05, whose settings sit at index 4.
                     Form.ActiveControl = Form.AlmOnOff(2)
                     Form.AlmOnOff(2).PerformClick()
                 End Sub)
        Assert.Equal("05", Bench.Ui(Function() Form.strAllPI_Alm_Address))
        Bench.WaitFor(Function() Form.AlmOnOff(2).Text = after, "the A reply")
        Assert.Equal(after, ComPorts.allGiDevices(4).FlowAlarmMode)
        Assert.Contains("!05,a," & after, Bench.Ui(Function() Form.txtMonitor.Text))
        ' Row 1's alarm switch is left as it was.
        Assert.Equal("E", Bench.Ui(Function() Form.AlmOnOff(1).Text))
    End Sub

    <Fact>
    Public Sub PILogWritesTheTableRounds()
        Bench.ReadAll()
        Dim logFile As String = Nothing
        Bench.Ui(Sub() Form.btnPILogControl.PerformClick())
        Bench.WaitFor(Function()
                          ' The log is written in the working directory; the wait ends once a
                          ' round with the third device has been logged.
                          logFile = Directory.GetFiles(".", "PILog_*.txt").FirstOrDefault()
                          Return logFile IsNot Nothing AndAlso File.ReadAllText(logFile).Contains("FIC-05")
                      End Function, "a logged round")
        Bench.Ui(Sub() Form.btnPILogControl.PerformClick())
        Assert.Equal("Start PI Log", Bench.Ui(Function() Form.btnPILogControl.Text))
        Assert.Contains("2" & vbTab & "FIC-02" & vbTab, File.ReadAllText(logFile))
        File.Delete(logFile)
    End Sub

    <Fact>
    Public Sub GasMixtureResynchronizesAllDevices()
        Bench.Connect()
        Bench.Ui(Sub() Form.GasMixtureToolStripMenuItem.PerformClick())
        ' Starting a gas mixture begins a sync of all devices and clears every device index to -1.
        Assert.True(Bench.Ui(Function() Form.MixtureActive And Form.SyncAllActive))
        Assert.True(Bench.Ui(Function() MainForm.AllPIDevIndexes.All(Function(i) i = -1)))
        Bench.Ui(Sub()
                     Form.StopToolStripMenuItem.PerformClick()
                     ' Clearing the flag lets a later ReadAll see a finished scan as polled, since
                     ' it checks that no mixture is active.
                     Form.MixtureActive = False
                 End Sub)
    End Sub
End Class
