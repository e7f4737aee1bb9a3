''' <summary>
''' Jobs 14 to 16: the analog I/O calibration, the events log and the linearization table,
''' opened from the main window's menu.
''' </summary>
<Collection("Program")>
Public Class DialogTests
    Inherits ProgramTests

    Public Sub New(ByVal bench As Bench)
        MyBase.New(bench)
    End Sub

    ''' <summary>
    ''' Picks the most recently opened form of type T; Last throws when none is open, so each caller
    ''' must open the dialog from the menu first.
    ''' </summary>
    Private Function Dialog(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    <Fact>
    Public Sub AnalogCalibrationSequencesRunToTheirEnd()
        ' Under the decimal-comma culture, the values this test reads from the monitor must still
        ' carry a decimal point, since it parses them with InvariantCulture and compares them as
        ' fixed strings.
        Bench.InCommaCulture(AddressOf RunAnalogCalibrations)
    End Sub

    Private Sub RunAnalogCalibrations()
        ' Makes device 01 the current device, so the calibration dialog addresses "!01" and the
        ' monitor checks below look for that prefix.
        Bench.ReadCurrent(1)
        Bench.Ui(Sub() Form.AnalogCalToolStripMenuItem.PerformClick())
        ' The first run after opening reads the input and output types, then goes on.
        Bench.Post(Sub() Dialog(Of AnalogOutCalDialog)().btnStartCal1.PerformClick())
        ' The start click was posted because it opens modal boxes that would block Invoke; each
        ' AnswerBox waits for the next box and closes it with OK, so the boxes must be answered in
        ' this order.
        Assert.Contains("Apply 5.0 Vdc", Bench.AnswerBox(DialogResult.OK))
        Assert.Contains("Apply 0.0 Vdc", Bench.AnswerBox(DialogResult.OK))
        Assert.Contains("Input calibration has been completed", Bench.AnswerBox(DialogResult.OK))
        Bench.AnswerBox(DialogResult.OK)
        ' Val reads the label's leading number, so the span and offset must come out near 4000 and
        ' 100 counts.
        Assert.InRange(Bench.Ui(Function() Val(Dialog(Of AnalogOutCalDialog)().lblSpanC1.Text)), 3990, 4010)
        Assert.InRange(Bench.Ui(Function() Val(Dialog(Of AnalogOutCalDialog)().lblOffsetC1.Text)), 90, 110)
        ' The "!01,MW:58" echo in the monitor shows that the last write of the input calibration
        ' was answered, so the sent span is in the monitor before it is parsed.
        Bench.WaitFor(Function() Form.txtMonitor.Text.Contains("!01,MW:58"), "the input calibration written")
        ' The span sent is 1 over a whole count difference, whole to its twelfth decimal.
        Dim counts As Double = 1.0 / Double.Parse(Text.RegularExpressions.Regex.Match(Bench.Ui(Function() Form.txtMonitor.Text), "!01,mw,57,([0-9.]+)\r\n").Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
        ' For example, a sent span of 0.000256410256 gives 1 / span = 3900.0000006, which lies
        ' inside 3880 to 3920 and within 0.001 of the whole number 3900.
        Assert.InRange(counts, 3880, 3920)
        Assert.InRange(counts - Math.Round(counts), -0.001, 0.001)

        ' The output calibration runs from the second tab; its first box names the meter, and the
        ' next two take the currents read at the high and low points.
        Bench.Ui(Sub() Dialog(Of AnalogOutCalDialog)().TabControl1.SelectedTab = Dialog(Of AnalogOutCalDialog)().TabPage2)
        Bench.Post(Sub() Dialog(Of AnalogOutCalDialog)().Button2.PerformClick())
        Assert.Contains("connected to AmpMeter", Bench.AnswerBox(DialogResult.OK))
        Bench.AnswerBox(DialogResult.OK, "19.9")
        Bench.AnswerBox(DialogResult.OK, "4.1")
        Assert.Contains("Output calibration has been completed", Bench.AnswerBox(DialogResult.OK))
        Bench.AnswerBox(DialogResult.OK)
        ' Allows 40 seconds rather than the default 20 for the output writes to be answered.
        Bench.WaitFor(Function() Form.txtMonitor.Text.Contains("!01,MW:50"), "the output calibration written", 40)
        ' 4000 at 19.9 mA and 400 at 4.1 mA give 3600 / 15.8 a mA and 400 - 4.1 * 3600 / 15.8.
        Assert.Contains("!01,mw,49,227.848101265823" & vbCrLf, Bench.Ui(Function() Form.txtMonitor.Text))
        ' Only the start of the offset is matched, with no line end, so further digits after
        ' -534.177215 still pass.
        Assert.Contains("!01,mw,50,-534.177215" & vbCrLf, Bench.Ui(Function() Form.txtMonitor.Text))

        Bench.Ui(Sub()
                     Dialog(Of AnalogOutCalDialog)().TabControl1.SelectedTab = Dialog(Of AnalogOutCalDialog)().TabPage1
                     Dialog(Of AnalogOutCalDialog)().cmdTest1.PerformClick()
                 End Sub)
        ' Val compares the label and the set point as numbers, so a different number of decimals
        ' or a comma-culture format still matches.
        Bench.WaitFor(Function() Val(Dialog(Of AnalogOutCalDialog)().lblInputEU.Text) = Val(ComPorts.allPiDevices(0).SetPoint), "the F reply, the controller's flow at its set point")
        Bench.Ui(Sub() Dialog(Of AnalogOutCalDialog)().Button1.PerformClick())
    End Sub

    <Fact>
    Public Sub EventsLogLoadsAndPrintsTheDevicesRecords()
        OpenEventsLog()
        ' Button3 loads the events between the two index boxes, which the SLS reply set to start
        ' at 0.
        Bench.Ui(Sub() Dialog(Of EL_FromEE)().Button3.PerformClick())
        WaitForLoadedEvents("the events")
        Dim lines As String() = Bench.Ui(Function() Dialog(Of EL_FromEE)().TextBox1.Lines)
        Assert.Equal("0", lines(0).Split(vbTab(0))(0))
        ' Reads the fourth line, which the wait in OpenEventsLog ensures exists with an end index
        ' of at least 3.
        Assert.EndsWith(vbTab & "11" & vbTab & "POWER ON EVENT", lines(3))

        ' The process id in the file name keeps parallel test runs from sharing the file.
        Dim saved As String = IO.Path.Combine(IO.Path.GetTempPath(), "talvonex-test-" & Diagnostics.Process.GetCurrentProcess().Id & ".vel")
        ' Posted because the save button opens a modal file box; the test then fills it by
        ' searching all nested controls.
        Bench.Post(Sub() Dialog(Of EL_FromEE)().Button1.PerformClick())
        Bench.WaitFor(Function() Application.OpenForms.OfType(Of Form)().Any(Function(f) f.Modal), "the save box")
        Bench.Ui(Sub()
                     Dim box As Form = Application.OpenForms.OfType(Of Form)().Last(Function(f) f.Modal)
                     Descendants(box).OfType(Of ComboBox)().First(Function(c) c.Text.StartsWith("TNX")).Text = saved
                     Descendants(box).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                 End Sub)
        Assert.Contains("has been Saved", Bench.AnswerBox(DialogResult.OK))
        ' The saved file must hold the text box's lines in order, with the empty ones left out.
        Assert.Equal(lines.Where(Function(l) l <> "").ToArray(), IO.File.ReadAllLines(saved))
        IO.File.Delete(saved)

        ' A device with one event: the end index is 0.
        Bench.Ui(Sub()
                     Dialog(Of EL_FromEE)().NumericUpDown2.Value = 0
                     Dialog(Of EL_FromEE)().Button3.PerformClick()
                 End Sub)
        WaitForLoadedEvents("the one event")
        ' Exactly the first line and one line end, so only event 0 was loaded.
        Assert.Equal(lines(0) & vbCrLf, Bench.Ui(Function() Dialog(Of EL_FromEE)().TextBox1.Text))
        ' The print counts as done once a new PDF appears in the user's PDF folder, so the count
        ' is taken before clicking.
        Dim pdfs As Integer = PrintedFiles()
        Bench.Ui(Sub() Dialog(Of EL_FromEE)().Button4.PerformClick())
        Bench.WaitFor(Function() PrintedFiles() > pdfs, "the printed log", 60)
        Bench.Ui(Sub() Dialog(Of EL_FromEE)().Button2.PerformClick())
    End Sub

    ''' <summary>
    ''' Opens the events log of device 1 from the menu and waits for the count of its events.
    ''' </summary>
    Private Sub OpenEventsLog()
        Bench.ReadCurrent(1)
        Bench.Ui(Sub() Form.EventsLogToolStripMenuItem.PerformClick())
        Bench.WaitFor(Function() Dialog(Of EL_FromEE)().NumericUpDown2.Value >= 3, "the SLS reply")
    End Sub

    Private Sub WaitForLoadedEvents(ByVal what As String)
        ' Also waits for an empty queue and a ready port, so no reply of the load is still pending
        ' when the text is read.
        Bench.WaitFor(Function() Dialog(Of EL_FromEE)().EL_Loaded And ComPorts.TxQueueTailIndex = 0 And Form.UserPort1.ReadyToTransmit, what)
    End Sub

    Private Shared Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        ' Walks the tree depth first, yielding each control before its children, so controls
        ' nested in panels are found too.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    Private Shared Function PrintedFiles() As Integer
        Dim folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' With no folder the count is 0, so the first printed file still counts as growth.
        If Not IO.Directory.Exists(folder) Then Return 0
        Return IO.Directory.GetFiles(folder, "*.pdf").Length
    End Function

    <Fact>
    Public Sub EventsLogTakesEmptySlotsOnlyWhenAllDataIsAsked()
        OpenEventsLog()
        ' Reads the same two slots twice: as events only they give empty text, and with all data
        ' each gives its index, four tabs and "EMPTY".
        For Each allData As Boolean In {False, True}
            Bench.Ui(Sub()
                         Dim log As EL_FromEE = Dialog(Of EL_FromEE)()
                         log.NumericUpDown1.Value = 100
                         log.NumericUpDown2.Value = 101
                         log.RadioButton2.Checked = allData
                         log.RadioButton1.Checked = Not allData
                         log.Button3.PerformClick()
                     End Sub)
            WaitForLoadedEvents("the slots")
            Assert.Equal(If(allData, "100" & vbTab & vbTab & vbTab & vbTab & "EMPTY" & vbCrLf & "101" & vbTab & vbTab & vbTab & vbTab & "EMPTY" & vbCrLf, ""), Bench.Ui(Function() Dialog(Of EL_FromEE)().TextBox1.Text))
        Next
        Bench.Ui(Sub() Dialog(Of EL_FromEE)().Button2.PerformClick())
    End Sub

    <Fact>
    Public Sub LinearizationTableLoadsAndWritesAPoint()
        ' The linearization table is read from device 02, whose settings live at index 1 of the
        ' device arrays.
        Bench.ReadCurrent(2)
        Bench.Ui(Sub() Form.LinTableToolStripMenuItem.PerformClick())
        Bench.WaitFor(Function() Not Dialog(Of LTCalibration)().EELoadActive, "the 22 points")
        Assert.Equal("100.0", Bench.Ui(Function() Dialog(Of LTCalibration)().txtPFS(10).Text))
        Bench.Ui(Sub()
                     Dim table As LTCalibration = Dialog(Of LTCalibration)()
                     table.rdButton(3).PerformClick()
                     table.txtPFS(3).Text = "35"
                     ' Calls the key handler directly with Enter, as a typed Enter would, to send
                     ' the value of selected row 3.
                     table.PFSTextBox_KeyPress(table.txtPFS(3), New KeyPressEventArgs(ChrW(13)))
                     table.RadioButton1.Checked = True
                     table.cmbVolUnits.SelectedItem = "gal/min"
                 End Sub)
        ' The wait needs both the units reply and the linearizer reply for device 02.
        Bench.WaitFor(Function() ComPorts.allGiDevices(1).VolFlowUnits = "gal/min" And ComPorts.allGiDevices(1).PWM_FlowLinearizer = "E", "the U and SCL replies")
        Bench.WaitFor(Function() Dialog(Of LTCalibration)().TextBox1.Text = ComPorts.allPiDevices(1).VolFlow, "the flow monitor")
        ' Units that the list does not hold are shown as the device gives them.
        Bench.Ui(Sub()
                     Dialog(Of LTCalibration)().Button1.PerformClick()
                     ' Sends units that the combo box does not list, straight to the queue.
                     ComPorts.SendComandToTxQueue("u,Nm^3/hr")
                 End Sub)
        Bench.WaitFor(Function() ComPorts.allGiDevices(1).VolFlowUnits = "Nm^3/hr", "the unlisted units")
        Bench.Ui(Sub() Form.LinTableToolStripMenuItem.PerformClick())
        Bench.WaitFor(Function() Not Dialog(Of LTCalibration)().EELoadActive, "the 22 points again")
        Assert.Equal("35.0", Bench.Ui(Function() Dialog(Of LTCalibration)().txtPFS(3).Text))
        Assert.Equal("Nm^3/hr", Bench.Ui(Function() Dialog(Of LTCalibration)().lblEU.Text))
        Bench.Ui(Sub()
                     Dialog(Of LTCalibration)().Button1.PerformClick()
                     ' Puts back litr/min, because other tests expect rows ending in " litr/min".
                     ComPorts.SendComandToTxQueue("u,litr/min")
                 End Sub)
        Bench.WaitFor(Function() ComPorts.allGiDevices(1).VolFlowUnits = "litr/min", "the units back")
    End Sub

    <Fact>
    Public Sub LinearizationEntriesGoToTheirRowsAddressesWithinRange()
        Bench.InCommaCulture(AddressOf WriteLinearizationEntries)
    End Sub

    Private Sub WriteLinearizationEntries()
        Bench.ReadCurrent(2)
        Bench.Ui(Sub() Form.LinTableToolStripMenuItem.PerformClick())
        Bench.WaitFor(Function() Not Dialog(Of LTCalibration)().EELoadActive, "the 22 points")
        Dim queued As String() = Bench.Ui(Function()
                                              Dim table As LTCalibration = Dialog(Of LTCalibration)()
                                              ' Notes the queue tail first, so only the commands
                                              ' queued by the two edits below are taken.
                                              Dim first As Integer = ComPorts.TxQueueTailIndex
                                              table.rdButton(0).PerformClick()
                                              table.txtFreqVal(0).Text = "110"
                                              table.FreqTextBox_KeyPress(table.txtFreqVal(0), New KeyPressEventArgs(ChrW(13)))
                                              table.rdButton(9).PerformClick()
                                              table.txtPFS(9).Text = "90"
                                              table.PFSTextBox_KeyPress(table.txtPFS(9), New KeyPressEventArgs(ChrW(13)))
                                              Return ComPorts.TxQueue.Skip(first).Take(ComPorts.TxQueueTailIndex - first).ToArray()
                                          End Function)
        ' Frequency 110 in row 0 is queued to address 119 as 1.1, and 90 % in row 9 to address 100
        ' as 0.9, both with a point under the comma culture.
        Assert.Equal({"mw,119,1.1", "mw,100,0.9"}, queued)
        ' The first and last percent-of-full-scale fields stay locked.
        Assert.False(Bench.Ui(Function() Dialog(Of LTCalibration)().txtPFS(0).Enabled Or Dialog(Of LTCalibration)().txtPFS(10).Enabled))
        Bench.Ui(Sub() Dialog(Of LTCalibration)().txtPFS(9).Text = "100.5")
        ' Posted because the out-of-range value opens a message box.
        Bench.Post(Sub() Dialog(Of LTCalibration)().PFSTextBox_KeyPress(Nothing, New KeyPressEventArgs(ChrW(13))))
        Assert.StartsWith("PFS Value is out of the range [0-100.0] %F.S.: 100.5", Bench.AnswerBox(DialogResult.OK))
        Bench.WaitFor(Function() Form.txtMonitor.Text.Contains("!02,MW:100"), "the written point")
        ' The rejected 100.5 must never be sent as 1.005.
        Assert.DoesNotContain("mw,100,1.005", Bench.Ui(Function() Form.txtMonitor.Text))
        Bench.Ui(Sub() Dialog(Of LTCalibration)().Button1.PerformClick())
    End Sub
End Class
