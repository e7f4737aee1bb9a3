''' <summary>
''' Jobs 11 to 13, the device settings dialog, and the reply parsers that its panels rest on.
''' </summary>
<Collection("Program")>
Public Class SettingsTests
    Inherits ProgramTests

    ''' <summary>
    ''' Every test in the "Program" collection receives the same Bench, and xUnit runs the tests of
    ''' one collection one after another, so each test here starts from whatever state the previous
    ''' one left.
    ''' </summary>
    Public Sub New(ByVal bench As Bench)
        MyBase.New(bench)
    End Sub

    <Fact>
    Public Sub TreeNodesShowTheirPanelsWithTheDevicesValues()
        Bench.ReadCurrent(1)
        Bench.ShowSettingsNode("General Info")
        ' WaitFor keeps checking the condition, and the text names what was awaited. Because the
        ' condition uses And rather than AndAlso, both labels are read on every check and must
        ' match at the same moment.
        Bench.WaitFor(Function() CopyFilePanel.GetInstance.lblModelNumber.Text = "TNX-FC-100-01" And CopyFilePanel.GetInstance.lblFlowingFluid.Text = "Air", "the general info")
        Bench.ShowSettingsNode("Totalizer #2")
        Bench.WaitFor(Function() Total2Panel.GetInstance.txtAlarmLFL.Text = "5000.000" And Total2Panel.GetInstance.lblToalReading.Text.StartsWith("+"), "totalizer #2")
        Bench.ShowSettingsNode("System Events Register")
        ' The events register panel shows each flag as an "X" or an "O" label, so slot 11 and slot
        ' 0 must have opposite states after the read.
        Bench.WaitFor(Function() AER_Panel.GetInstance.Ulabels(11).Text = "X" And AER_Panel.GetInstance.Ulabels(0).Text = "O", "the events register")
        Bench.ShowSettingsNode("Pulse Output")
        ' ShownPanel returns the panel that the dialog is displaying, so selecting the Pulse
        ' Output node must put a PulseOutput there.
        Assert.IsType(Of PulseOutput)(Bench.ShownPanel())
        ' Cancel hides the dialog, and closing disposes it; the menu shows it again with its tree
        ' and its panels.
        For Each closed As Boolean In {False, True}
            ' On the first pass the dialog is taken down with Cancel, and on the second with
            ' Close. The menu item then reopens it.
            Bench.Ui(Sub()
                         If closed Then Application.OpenForms.OfType(Of MeterSettingsDialog)().First().Close() Else Application.OpenForms.OfType(Of MeterSettingsDialog)().First().btnCancel.PerformClick()
                         Form.DeviceSettingsToolStripMenuItem.PerformClick()
                     End Sub)
            ' A node is picked on the reopened dialog to show that its tree and panels work again
            ' after either way of closing.
            Bench.ShowSettingsNode("Flow Alarm")
            Assert.IsType(Of FlowAlarmPanel)(Bench.ShownPanel())
        Next
    End Sub

    <Fact>
    Public Sub PanelIsFilledFromAReplyOnlyWhileItIsOpen()
        Bench.ReadCurrent(1)
        ' The command is queued directly rather than through a panel, so the reply arrives while
        ' the Local Display panel was never opened.
        Bench.Ui(Sub() ComPorts.SendComandToTxQueue("l,c"))
        ' An empty queue and a ready port mean the "l,c" command has been sent and its reply
        ' handled.
        Bench.WaitFor(Function() ComPorts.TxQueueTailIndex = 0 And Form.UserPort1.ReadyToTransmit, "the LC reply")
        ' The reply did not create the panel, because panelInstance is still Nothing.
        Assert.Null(LCD_Panel.panelInstance)
        Bench.ShowSettingsNode("Local Display")
        ' The panel shows the reply's values only once its node is opened.
        Bench.WaitFor(Function() LCD_Panel.GetInstance.NumLCDContrast.Value = 128 And LCD_Panel.GetInstance.chkMask(3).Checked, "the local display")
    End Sub

    <Fact>
    Public Sub GeneralSettingsWritesWhatChanged()
        ' The scenario runs inside Bench.InCommaCulture, so the panel's number text is checked
        ' under that culture as well.
        Bench.InCommaCulture(AddressOf WriteGeneralSettings)
    End Sub

    Private Sub WriteGeneralSettings()
        ' The device read with 5 is the one checked below as allGiDevices(4).
        Bench.ReadCurrent(5)
        Bench.ShowSettingsNode("General Settings")
        Bench.WaitFor(Function() FUC_Panel.GetInstance.RadioButton2.Checked And FUC_Panel.GetInstance.TextBox2P.Text = "FIC-05", "the general settings")
        Bench.Ui(Sub()
                     FUC_Panel.GetInstance.RadioButton1.Checked = True
                     FUC_Panel.GetInstance.TextBox3P.Text = "40"
                     ' This switches to RadioButton1 with a set point of 40 and writes the
                     ' changes.
                     FUC_Panel.GetInstance.ExececuteMethodButton.PerformClick()
                 End Sub)
        Bench.WaitFor(Function() ComPorts.TxQueueTailIndex = 0 And Form.UserPort1.ReadyToTransmit, "the writes")
        Bench.Ui(Sub()
                     FUC_Panel.GetInstance.RadioButton2.Checked = True
                     FUC_Panel.GetInstance.TextBox3P.Text = ""
                     ' The controls are changed away from the device's values so that Reset must
                     ' reload them from the device.
                     FUC_Panel.GetInstance.ResetValuesButton.PerformClick()
                 End Sub)
        Bench.WaitFor(Function() FUC_Panel.GetInstance.RadioButton1.Checked And FUC_Panel.GetInstance.TextBox3P.Text = "40", "the device's new settings")
        Assert.Equal("M", ComPorts.allGiDevices(4).DeviceFunction)
        ' With function "M", the set-point box is disabled.
        Assert.False(Bench.Ui(Function() FUC_Panel.GetInstance.TextBox3P.Enabled))

        Bench.Ui(Sub() FUC_Panel.GetInstance.TextBox3P.Text = "150")
        ' Post is used instead of Ui because the click opens a message box. AnswerBox reads that
        ' box, answers OK, and returns its text.
        Bench.Post(Sub() FUC_Panel.GetInstance.ExececuteMethodButton.PerformClick())
        Assert.StartsWith("Set Point Value is out of the range [0.0-150.0] %FS: 150", Bench.AnswerBox(DialogResult.OK))
        Bench.Ui(Sub()
                     FUC_Panel.GetInstance.RadioButton2.Checked = True
                     FUC_Panel.GetInstance.TextBox3P.Text = "40"
                     FUC_Panel.GetInstance.ExececuteMethodButton.PerformClick()
                 End Sub)
        Bench.WaitFor(Function() ComPorts.allGiDevices(4).DeviceFunction = "C" And ComPorts.TxQueueTailIndex = 0, "the controller function back")
        ' Going back to the controller function with the same set point must not log the command
        ' mw,34,1.5.
        Assert.DoesNotContain("mw,34,1.5", Bench.Ui(Function() Form.txtMonitor.Text))
    End Sub

    <Fact>
    Public Sub TemperatureAlarmReadsAndWritesItsLimitsAndMode()
        Bench.ReadCurrent(1)
        Bench.ShowSettingsNode("Temperature Alarm")
        ' The TAS reply fills the high limit (60) and the numeric box (10). These are the same
        ' fields as "TAS:E,0,60,10,1" further down.
        Bench.WaitFor(Function() TempAlarmPanel.GetInstance.txtAlarmHTL.Text = "60" And TempAlarmPanel.GetInstance.NumericUpDown1.Value = 10, "the TAS reply")
        Bench.Ui(Sub()
                     TempAlarmPanel.GetInstance.txtAlarmHTL.Text = "90"
                     TempAlarmPanel.GetInstance.txtAlarmLTL.Text = "-5"
                     TempAlarmPanel.GetInstance.RadioButton2.Checked = True
                     TempAlarmPanel.GetInstance.ExececuteMethodButton.PerformClick()
                 End Sub)
        ' The test waits until the device record holds the new low limit of -5 and the queue is
        ' empty, which means both limit writes were answered.
        Bench.WaitFor(Function() ComPorts.allGiDevices(0).LowTempAlarmLimit = "-5" And ComPorts.TxQueueTailIndex = 0, "the TAH and TAL replies")
        Bench.Ui(Sub()
                     TempAlarmPanel.GetInstance.txtAlarmHTL.Text = ""
                     TempAlarmPanel.GetInstance.RadioButton1.Checked = True
                     ' The high limit is blanked and the mode flipped before Reset, so the values
                     ' checked next can only come from the device.
                     TempAlarmPanel.GetInstance.ResetValuesButton.PerformClick()
                 End Sub)
        Bench.WaitFor(Function() TempAlarmPanel.GetInstance.txtAlarmHTL.Text = "90" And TempAlarmPanel.GetInstance.txtAlarmLTL.Text = "-5", "the device's new limits")
        ' RadioButton2 was chosen before the write, so after the reload it must be the one
        ' checked.
        Assert.True(Bench.Ui(Function() TempAlarmPanel.GetInstance.RadioButton2.Checked And Not TempAlarmPanel.GetInstance.RadioButton1.Checked), "the device's mode shows Disabled")
    End Sub

    <Fact>
    Public Sub TemperatureLimitsOutOfRangeOrOrderAreRefused()
        Bench.ReadCurrent(1)
        Bench.ShowSettingsNode("Temperature Alarm")
        ' The monitor length is recorded so that only text logged after this point is searched at
        ' the end.
        Dim before As Integer = Bench.Ui(Function() Form.txtMonitor.TextLength)
        ' Each triple gives a high limit, a low limit and a piece of the expected message. The
        ' cases are 261 above 260, -21 below -20.1, and a high limit equal to the low one.
        For Each limits As String() In {New String() {"261", "0", "more than 260"}, New String() {"50", "-21", "less than -20.1"}, New String() {"30", "30", "has to be more than"}}
            Bench.Ui(Sub()
                         TempAlarmPanel.GetInstance.txtAlarmHTL.Text = limits(0)
                         TempAlarmPanel.GetInstance.txtAlarmLTL.Text = limits(1)
                     End Sub)
            Bench.Post(Sub() TempAlarmPanel.GetInstance.ExececuteMethodButton.PerformClick())
            Assert.Contains(limits(2), Bench.AnswerBox(DialogResult.OK))
        Next
        ' Once the queue is empty, any temperature alarm write would already be in the monitor
        ' text.
        Bench.WaitFor(Function() ComPorts.TxQueueTailIndex = 0, "the polls")
        Assert.DoesNotContain(",ta,h,", Bench.Ui(Function() Form.txtMonitor.Text.Substring(before)))
    End Sub

    ''' <summary>
    ''' Hands a reply to ProcessRxMessage as the receive path does, after the command it answers.
    ''' </summary>
    Private Sub Reply(ByVal command As String, ByVal text As String)
        Bench.Ui(Sub()
                     ' The command is registered first so that ProcessRxMessage knows which
                     ' request the "!01,"-framed reply answers.
                     Form.UserPort1.GetTxCommandInfo(command)
                     Form.UserPort1.ProcessRxMessage("!01," & text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ReplyParsersStoreWholeRepliesOnly()
        Bench.Connect()
        ' Setting CurDevInd to 0 sends every parsed reply to allGiDevices(0).
        Bench.Ui(Sub() Form.CurDevInd = 0)
        Reply("df", "DF:M")
        Assert.Equal("M", ComPorts.allGiDevices(0).DeviceFunction)
        Reply("df", "DF:")
        ' Three bad replies follow: an empty value, a wrong tag ("FD"), and a missing colon
        ' ("DFC"). Each must leave the stored "M" untouched.
        Reply("df,C", "FD:C")
        Reply("df,C", "DFC")
        Assert.Equal("M", ComPorts.allGiDevices(0).DeviceFunction)
        Reply("df,C", "DF:C")
        Assert.Equal("C", ComPorts.allGiDevices(0).DeviceFunction)

        Reply("sc,l,E", "SCL:E")
        Assert.Equal("E", ComPorts.allGiDevices(0).PWM_FlowLinearizer)

        Reply("p", "PO:E,10,0.5")
        ' A PO reply with three fields stores nothing, so POMode stays Nothing. The four-field
        ' reply after it fills all four properties.
        Assert.Null(ComPorts.allGiDevices(0).POMode)
        Reply("p", "PO:E,10,0.5,100")
        Assert.Equal({"E", "10", "0.5", "100"}, {ComPorts.allGiDevices(0).POMode, ComPorts.allGiDevices(0).POStartFlow, ComPorts.allGiDevices(0).POUnitPerPulse, ComPorts.allGiDevices(0).POActiveTime})

        Reply("og", "OG:D,1.0,1.0,0,0,0,28.96,extra")
        ' The seventh field takes the rest of the reply, so the trailing ",extra" stays in OG_MW.
        Assert.Equal("28.96,extra", ComPorts.allGiDevices(0).OG_MW)
    End Sub

    ''' <summary>
    ''' Hands a reply straight to its parser, after the command it answers, and returns the
    ''' parser's verdict.
    ''' </summary>
    Private Function Parsed(ByVal command As String, ByVal parser As Func(Of ComPorts, String, Boolean), ByVal text As String) As Boolean
        ' The parser runs on the UI thread, and its Boolean result is passed back to the caller.
        Return Bench.Ui(Function()
                            Form.UserPort1.GetTxCommandInfo(command)
                            Return parser(Form.UserPort1, text)
                        End Function)
    End Function

    <Fact>
    Public Sub ReplyParsersTakeEveryFieldOfAWholeReply()
        Bench.Connect()
        ' The current panel instances are saved so the Finally block can put them back for later
        ' tests in the collection.
        Dim flowAlarm As FlowAlarmPanel = FlowAlarmPanel.panelInstance
        Dim tempAlarm As TempAlarmPanel = TempAlarmPanel.panelInstance
        Bench.Ui(Sub()
                     Form.CurDevInd = 0
                     FlowAlarmPanel.panelInstance = Nothing
                     TempAlarmPanel.panelInstance = Nothing
                     ' SEM_Panel is created so that the SLM reply has checkboxes to fill.
                     SEM_Panel.GetInstance()
                 End Sub)
        Try
            ' The latches are stored with their panels closed.
            Assert.True(Parsed("a,s", Function(p, r) p.Process_A_Message(r), "AS:E,80,20,5,1"))
            Assert.True(Parsed("ta,s", Function(p, r) p.Process_TA_Message(r), "TAS:E,0,60,10,1"))
            Assert.True(Parsed("pa,s", Function(p, r) p.Process_PA_Message(r), "PAS:E,0,100000,5,1"))
            ' All three "S" replies end in 1, and each sets its device's latch.
            Assert.True(ComPorts.allGiDevices(0).FlowAlarmLatch And ComPorts.allGiDevices(0).TempAlarmLatch And ComPorts.allGiDevices(0).PresAlarmLatch)
            Parsed("a,a,1", Function(p, r) p.Process_A_Message(r), "AA:1")
            ' The AA reply leaves the delay of 5 from the AS reply in place.
            Assert.Equal("5", ComPorts.allGiDevices(0).FlowAlarmDelay)
            Assert.True(Parsed("a,c,90,10", Function(p, r) p.Process_A_Message(r), "AC:90,10"))

            Assert.True(Parsed("t,1,s", Function(p, r) p.Process_T_Message(r), "T1S:E,0,0.0,1000.000,030,0,060"))
            Assert.True(Parsed("t,1,c,10,500", Function(p, r) p.Process_T_Message(r), "T1C:10,500"))
            Assert.True(Parsed("t,1,m,U", Function(p, r) p.Process_T_Message(r), "T1M:U"))
            ' The T1M reply stores its single field as the count direction.
            Assert.Equal("U", ComPorts.allGiDevices(0).Total1CountDirection)

            Assert.True(Parsed("sl,m", Function(p, r) p.Process_SL_Message(r), "SLM:0005"))
            ' SLM:0005 has bits 0 and 2 set, so chkMask(2) is checked and chkMask(1) is not.
            Assert.True(Bench.Ui(Function() SEM_Panel.GetInstance.chkMask(2).Checked And Not SEM_Panel.GetInstance.chkMask(1).Checked))
            ' A reply without the expected tag is refused.
            Assert.False(Parsed("sl,r", Function(p, r) p.Process_SL_Message(r), "EMPTY"))
            Assert.True(Parsed("ps,a", Function(p, r) p.Process_PS_Message(r), "PSA:0005"))
            ' The F reply is a bare number with no tag, and it is still accepted.
            Assert.True(Parsed("f", Function(p, r) p.Process_F_Message(r), "12.5"))

            ' Garbled hex is refused, not thrown.
            Assert.False(Parsed("de", Function(p, r) p.Process_DE_Message(r), "DE:0G"))
            ' A nine-digit DM value is also refused rather than thrown.
            Assert.False(Parsed("dm", Function(p, r) p.Process_DM_Message(r), "DM:123456789"))
        Finally
            ' Restoring the saved instances leaves the shared Bench as the other tests expect it.
            Bench.Ui(Sub()
                         FlowAlarmPanel.panelInstance = flowAlarm
                         TempAlarmPanel.panelInstance = tempAlarm
                     End Sub)
        End Try
    End Sub
End Class
