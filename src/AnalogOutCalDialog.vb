''' <summary>
''' Calibrates a device's analog input and analog output through the serial command queue, then
''' writes the derived scale and offset into device registers with "mw" commands. Timer3 runs the
''' input side as a small state machine kept in ProgCurrentInd. Its first tick reads the device's
''' input and output types and labels the form. Later ticks send "read,0" while the user holds full
''' scale and then zero on the input terminals, and the counts in lblSpanC1 and lblOffsetC1 give
''' span and offset. The output side chains Button2, Timer1 and Timer2: the device is driven to a
''' high value and then a low value, and the user types a meter reading at each. Every timer handler
''' stops its own timer first, and a timer is started again only when its next step is due.
''' </summary>
Public Class AnalogOutCalDialog
    ''' <summary>
    ''' Meter readings the user types at the output's high and low points. Timer2 derives
    ''' Out1_Scale_mA and Out1_Offset_mA from them.
    ''' </summary>
    Public AOspan1Reading As Double
    Public AOoffset1Reading As Double

    ''' <summary>
    ''' Output scale and offset computed in Timer2, in both volt and mA mode. Offset1Str and
    ''' lblSpanV2 carry them to the device.
    ''' </summary>
    Public Out1_Scale_mA As Double
    Public Out1_Offset_mA As Double
    ''' <summary>
    ''' btnStartCal1 sets 1 and Button2 sets 2. The Cancel paths in Timer3 use it to pick which
    ''' group box to re-enable.
    ''' </summary>
    Public ChannelNumber As Integer
    ''' <summary>
    ''' Position 0 to 5 in the cmdTest2 output cycle. Load resets it to 0, so the first click sends
    ''' step 1, not step 0.
    ''' </summary>
    Public OutCurrentInd As Integer
    ''' <summary>
    ''' Set to 'V' or 'M' from the device record on Timer3's setup tick. Every check in this class
    ''' tests only for 'V', so any other value, including Nothing before setup, takes the mA branch.
    ''' </summary>
    Public AnalogInterfaceIn As String
    Public AnalogInterfaceOut As String
    ''' <summary>
    ''' True from Load until Cancel (Button1) clears it.
    ''' </summary>
    Friend FormAILoaded As Boolean = False

    ''' <summary>
    ''' Timer3's phase: 0 sets up labels and types, 1 reads the full-scale input, and 2 reads the
    ''' zero input. Each end of a run sets it back to 1, so setup repeats only after Cancel resets
    ''' it to 0.
    ''' </summary>
    Public ProgCurrentInd As Integer = 0
    ''' <summary>
    ''' Counts Timer3 ticks within a phase. A phase starts at 1 and ends when the count reaches 10,
    ''' so each phase sends nine "read,0" commands.
    ''' </summary>
    Friend ACProgBarCounter As Integer = 0


    ''' <summary>
    ''' Puts the dialog in its idle state with channel 1 selected. The progress bar and its caption
    ''' stay hidden until a run starts.
    ''' </summary>
    Private Sub AnalogOutCalDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OutCurrentInd = 0
        Label7.Visible = False
        ProgressBar1.Visible = False
        ChannelNumber = 1  'ch. 1 is Analog Input Form, ch.2 is Analog Output Form
        FormAILoaded = True
    End Sub

    ''' <summary>
    ''' Cancel/close clears the result labels and the output offset box, ends the conditioning test
    ''' and hides the form. Resetting ProgCurrentInd to 0 makes the next Timer3 tick reread the
    ''' device types and relabel the form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ProgCurrentInd = 0
        lblSpanV1.Text = ""
        lblOffsetV1.Text = ""
        lblSpanC1.Text = ""
        lblOffsetC1.Text = ""
        lblInputEU.Text = ""

        lblSpanV2.Text = ""
        lblOffsetV2.Text = ""
        lblSpanC2.Text = ""
        lblOffsetC2.Text = ""
        lblInputEU.Text = ""

        TextBox2.Text = ""
        ComPorts.SendComandToTxQueue("write,4,n") 'end of conditioning test
        FormAILoaded = False
        ' Hide keeps the instance, so fields such as the last meter readings and OutCurrentInd
        ' keep their values.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Starts input calibration: puts the device into its conditioning test, then asks the user to
    ''' apply full scale. The button is disabled before the prompt, so a second click can't start a
    ''' parallel run. Cancel re-enables it; OK leaves it off until Timer3 finishes or aborts.
    ''' </summary>
    Private Sub btnStartCal1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartCal1.Click
        lblSpanV1.Text = ""
        lblOffsetV1.Text = ""
        lblSpanC1.Text = ""
        lblOffsetC1.Text = ""
        lblInputEU.Text = ""
        ComPorts.SendComandToTxQueue("write,4,Y") 'start analog input conditioning test
        ' Selects channel 1 so that Timer3's Cancel paths re-enable the input group.
        ChannelNumber = 1
        Dim Msg As String
        ' The input type comes from the device record, since AnalogInterfaceIn is set only on the
        ' first tick of a run after load or Cancel.
        If ComPorts.allGiDevices(MainForm.CurDevInd).AInputType = "V" Then
            Msg = "Apply 5.0 Vdc to the TIO input terminals!" & vbCrLf & "Click [OK] when done."
        Else
            Msg = "Apply 20 mA to the TIO input terminals!" & vbCrLf & "Click [OK] when done."
        End If
        ' DefaultButton2 makes Cancel the default, here and in the other OK/Cancel prompts, so
        ' pressing Enter alone never confirms.
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2
        Dim Title As String = "Click [OK] to calibrate, [Cancel] to Quit"
        btnStartCal1.Enabled = False
        Dim response As MsgBoxResult = MsgBox(Msg, mStyle, Title)
        If response = MsgBoxResult.Ok Then
            GroupBox1.Enabled = False
            Label7.Visible = True
            ProgressBar1.Visible = True
            ' The bar runs from 1 to 10 to match ACProgBarCounter, which Timer3 steps together
            ' with the bar on each read tick.
            ProgressBar1.Minimum = 1
            ProgressBar1.Maximum = 10
            ProgressBar1.Value = 1
            ProgressBar1.Step = 1
            ACProgBarCounter = 1
            ' Timer3 ticks every 500 ms. Its first tick after load or Cancel sets up the interface
            ' types before the readings start.
            Timer3.Enabled = True
            Timer3.Start()
        Else
            btnStartCal1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Second step of output calibration, started by Button2 after it drives the output high.
    ''' Stopping the timer first keeps the tick from firing again while the sleeps and dialogs below
    ''' run. After the wait the user types the meter reading. An accepted reading is shown in
    ''' lblSpanC2, the output is driven to its low value, and Timer2 takes over.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()

        Dim Msg As String
        Dim Title As String
        If AnalogInterfaceOut = "V" Then
            Msg = "Enter VoltMeter Reading in Vdc." & vbCrLf & "Click [OK] when done, Click [Cancel] to Quit"
            Title = "Measure Span Voltage of Analog Output"
        Else
            Msg = "Enter AmpMeter Reading in mA." & vbCrLf & "Click [OK] when done, Click [Cancel] to Quit"
            Title = "Measure Span current of Analog Output"
        End If
        Dim DefaultValue As String = ""

        'progress bar 10s
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = 10
        ProgressBar1.Value = 1
        ProgressBar1.Step = 1
        ' Ten one-second sleeps on the form's thread, one bar step each. The value reaches 10
        ' after nine steps, and the tenth step stays at Maximum.
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        ProgressBar1.Visible = False
        Label7.Visible = False

        Beep()
        Dim AnsValue As Object = InputBox(Msg, Title, DefaultValue)
        If AnsValue Is "" Then
            GroupBox2.Enabled = True
            Button2.Enabled = True
            Exit Sub
        End If
        ' Val reads only the leading number. "4.95 V" gives 4.95, and text with no leading digits
        ' gives 0, which fails both thresholds below and aborts.
        AOspan1Reading = Val(AnsValue)
        If AnalogInterfaceOut = "V" Then
            ' Volt mode accepts 4.9 and up. The low point is then driven with a value of 0.
            If AOspan1Reading >= 4.9 Then
                lblSpanC2.Text = AnsValue
                ComPorts.SendComandToTxQueue("write,0,0") 'output zero 
                ProgressBar1.Visible = True
                ProgressBar1.Minimum = 1
                ProgressBar1.Maximum = 10
                ProgressBar1.Value = 1
                ProgressBar1.Step = 1
                Timer2.Enabled = True
                Timer2.Start()
                Label7.Visible = True
            Else
                MessageBox.Show("Analog Output 100% reading is below 4.9 Vdc." & vbCrLf & "Calibration is Aborted. Click [OK] to continue.")
                Label7.Visible = False
                GroupBox2.Enabled = True
                Button2.Enabled = True
                Exit Sub
            End If
        Else
            ' mA mode needs more than 16.0. The low point is then driven with 400, the value that
            ' the mA formula in Timer2 is built around.
            If AOspan1Reading > 16.0 Then
                lblSpanC2.Text = AnsValue
                ComPorts.SendComandToTxQueue("write,0,400") 'output zero
                ProgressBar1.Visible = True
                ProgressBar1.Minimum = 1
                ProgressBar1.Maximum = 10
                ProgressBar1.Value = 1
                ProgressBar1.Step = 1
                Timer2.Enabled = True
                Timer2.Start()
                Label7.Visible = True
            Else
                MessageBox.Show("Analog Output 100% reading is below 16.0 mA." & vbCrLf & "Calibration is Aborted. Click [OK] to continue.")
                Label7.Visible = False
                GroupBox2.Enabled = True
                Button2.Enabled = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Last step of output calibration. It waits about ten seconds at the low output, takes the
    ''' second meter reading and derives scale and offset. After confirmation it writes them to the
    ''' device.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Stop()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        Threading.Thread.Sleep(1000)
        ProgressBar1.PerformStep()
        ProgressBar1.Visible = False
        Label7.Visible = False

        Beep()
        Dim Msg As String
        Dim Title As String
        If AnalogInterfaceOut = "V" Then
            Msg = "Enter VoltMeter Reading in Vdc." & vbCrLf & "Click [OK] when done, Click [Cancel] to Quit"
            Title = "Measure Offset Voltage of Analog Output"
        Else
            Msg = "Enter AmpMeter Reading in mA." & vbCrLf & "Click [OK] when done, Click [Cancel] to Quit"
            Title = "Measure Offset current of Analog Output"
        End If
        Dim DefaultValue As String = ""
        Dim AnsValue As Object = InputBox(Msg, Title, DefaultValue)
        If AnsValue Is "" Then
            GroupBox2.Enabled = True
            Button2.Enabled = True
            Exit Sub
        End If
        ' Parsed with Val like the span reading. An unparsable entry gives 0, which passes both
        ' the 6.0 and the 0.5 checks.
        AOoffset1Reading = Val(AnsValue)
        ' The 6.0 limit applies in both modes. In volt mode a reading from 0.5 up to just under 6
        ' gets the volt message below, while 6 or more gets the outer mA message.
        If AOoffset1Reading < 6.0 Then '+/-6 mA offset
            lblOffsetC2.Text = AnsValue
            If AnalogInterfaceOut = "V" Then
                If AOoffset1Reading < 0.5 Then
                    ' Example: a span of 5.0 V and an offset of 0.02 V give a scale of 20000 / 5.0
                    ' = 4000 and an offset of -0.02 * 4000 = -80. The span was accepted only at
                    ' 4.9 or more, so the divisor is never zero.
                    Out1_Scale_mA = 20000 / AOspan1Reading 'Input Reading in Vdc ... covert to mA/V
                    Out1_Offset_mA = -AOoffset1Reading * Out1_Scale_mA
                Else
                    MessageBox.Show("Analog Output 0% F.S. reading is above 0.5 Vdc." & vbCrLf & "Calibration is Aborted. Click [OK] to continue.")
                    ProgressBar1.Visible = False
                    Label7.Visible = False
                    GroupBox2.Enabled = True
                    Button2.Enabled = True
                    Exit Sub
                End If
            Else
                ' 3600 is the gap between the two commanded values, 4000 and 400. Example:
                ' readings of 16.2 and 1.8 mA give 3600 / 14.4 = 250 and an offset of 400 - 1.8 *
                ' 250 = -50.
                Out1_Scale_mA = 3600 / (AOspan1Reading - AOoffset1Reading)
                ' The scale above divides by more than 10, since the span was accepted only above
                ' 16 and the offset only below 6. With this offset, reading * scale + offset gives
                ' 400 at the low reading and 4000 at the high one.
                Out1_Offset_mA = 400.0 - AOoffset1Reading * Out1_Scale_mA
            End If
            ' The offset text is built once and used for both the label and the save command, so
            ' both carry the same rounded value.
            Dim Offset1Str As String = Out1_Offset_mA.ToString("#0.######", Globalization.CultureInfo.InvariantCulture)
            ' Only the offset is cut to six decimals. The scale is sent with ToString's full
            ' precision. Both take a decimal point whatever the culture, since a comma separates
            ' the command's fields.
            lblSpanV2.Text = Out1_Scale_mA.ToString(Globalization.CultureInfo.InvariantCulture)
            lblOffsetV2.Text = Offset1Str

            Dim Msg2 As String
            If AnalogInterfaceOut = "V" Then
                Msg2 = "0-5 Vdc Output calibration has been completed!" & vbCrLf & "Click [OK] to save calibration parameters."
            Else
                Msg2 = "4-20mA Output calibration has been completed!" & vbCrLf & "Click [OK] to save calibration parameters."
            End If
            Dim mStyle As MsgBoxStyle = MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2
            Title = "Click [OK] to Save, [Cancel] to Quit"
            Dim response As MsgBoxResult = MsgBox(Msg2, mStyle, Title)
            If response = MsgBoxResult.Ok Then
                ' Volt mode saves to registers 55 and 56, mA mode to 49 and 50. The scale comes
                ' from lblSpanV2's text, so the device gets exactly the value shown. Button4 and
                ' TextBox2 later write the same offset register.
                If AnalogInterfaceOut = "V" Then
                    ComPorts.SendComandToTxQueue("mw,55," & lblSpanV2.Text)
                    ComPorts.SendComandToTxQueue("mw,56," & Offset1Str)
                Else
                    ComPorts.SendComandToTxQueue("mw,49," & lblSpanV2.Text)
                    ComPorts.SendComandToTxQueue("mw,50," & Offset1Str)
                End If

                If AnalogInterfaceOut = "V" Then
                    MessageBox.Show("Analog 0-5 Vdc Output Calibration has been completed." & vbCrLf & "Click [OK] to continue.")
                    GroupBox2.Enabled = True
                Else
                    MessageBox.Show("Analog 4-20mA Output Calibration has been completed." & vbCrLf & "Click [OK] to continue.")
                    GroupBox2.Enabled = True
                End If
                Button2.Enabled = True
            Else
                ' Cancel sends nothing, but the labels keep showing the computed values.
                If AnalogInterfaceOut = "V" Then
                    MessageBox.Show("WARNING: Analog 0-5 Vdc Output Calibration has been Aborted." & vbCrLf & "Click [OK] to continue.")
                    GroupBox2.Enabled = True
                Else
                    MessageBox.Show("WARNING: Analog 4-20mA Output Calibration has been Aborted." & vbCrLf & "Click [OK] to continue.")
                    GroupBox2.Enabled = True
                End If
                ProgressBar1.Visible = False
                Label7.Visible = False
                GroupBox2.Enabled = True
                Button2.Enabled = True
                Exit Sub
            End If
        Else '+/-6 mA offset error
            MessageBox.Show("Analog Output 0% F.S. reading is above 6.0 mA." & vbCrLf & "Calibration is Aborted. Click [OK] to continue.")
            ProgressBar1.Visible = False
            Label7.Visible = False
            GroupBox2.Enabled = True
            Button2.Enabled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' First step of output calibration. After the user confirms the meter is connected, three
    ''' commands go out in this order: the register 1000 write, the test start and the high output
    ''' value of 4000. Timer1 then takes over. Cancel sends nothing and changes no controls.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ChannelNumber = 2
        Dim Msg As String
        If AnalogInterfaceOut = "V" Then
            Msg = "Make Sure TIO Analog Output (pin 5) is connected to VoltMeter!" & vbCrLf & "Click [OK] when done."
        Else
            Msg = "Make Sure TIO Analog Output (pin 5) is connected to AmpMeter!" & vbCrLf & "Click [OK] when done."
        End If
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2
        Dim Title As String = "Click [OK] to calibrate, [Cancel] to Quit"
        Dim response As MsgBoxResult = MsgBox(Msg, mStyle, Title)
        If response = MsgBoxResult.Ok Then
            Label7.Visible = True
            GroupBox2.Enabled = False
            ComPorts.SendComandToTxQueue("mw,1000,1") 'enable analog output conditioning ISR overwrite
            ComPorts.SendComandToTxQueue("write,4,Y") 'start analog output conditioning test
            ComPorts.SendComandToTxQueue("write,0,4000") 'output 16mA / 5Vdc
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 1
            ProgressBar1.Maximum = 10
            ProgressBar1.Value = 1
            ProgressBar1.Step = 1
            Timer1.Enabled = True
            Timer1.Start()
            ' Button2 stays off until the run ends. Every exit of Timer1 except the hand-off to
            ' Timer2, and every exit of Timer2, re-enables it.
            Button2.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Limits the manual output box to digits, Backspace and '.'. On Enter it sends the typed value
    ''' as a direct output: command 1 in volt mode if the value is at least 0 and under 5.5, command
    ''' 2 in mA mode if it is at least 0 and under 25. Values out of range are dropped without a
    ''' message. The range check parses the text with Val, but the command carries the text as
    ''' typed. Enter itself is not suppressed, because only keys set to 0 are marked handled.
    ''' </summary>
    Private Sub txtAOut2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAOut2.KeyPress
        Dim keyascii As Integer = Asc(e.KeyChar)
        If Not IsNumeric(Chr(keyascii)) And (keyascii <> 8) And (keyascii <> 46) Then
            If keyascii = 13 Then
                If AnalogInterfaceOut = "V" Then
                    If (Val(txtAOut2.Text) >= 0.0 And Val(txtAOut2.Text) < 5.5) Then
                        ComPorts.SendComandToTxQueue("write,1," & Me.txtAOut2.Text)
                    End If
                Else
                    If (Val(txtAOut2.Text) >= 0.0 And Val(txtAOut2.Text) < 25.0) Then
                        ComPorts.SendComandToTxQueue("write,2," & Me.txtAOut2.Text)
                    End If
                End If
            Else
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Queues the one-letter command "f" and changes nothing on the form.
    ''' </summary>
    Private Sub cmdTest1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest1.Click
        ComPorts.SendComandToTxQueue("f")
    End Sub

    ''' <summary>
    ''' Steps the output through six fixed test points and mirrors each one into txtAOut2, so the
    ''' box shows what was sent. Volt mode uses command 1 with 0, 1.25, 2.5, 3.75, 5.0 and then 5.1.
    ''' mA mode uses command 2 with 0 and then 4 to 20 in steps of 4.
    ''' </summary>
    Private Sub cmdTest2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest2.Click
        OutCurrentInd = OutCurrentInd + 1
        ' Example: from 5 the increment gives 6, which wraps to 0 and sends the zero point.
        If OutCurrentInd > 5 Then OutCurrentInd = 0
        If AnalogInterfaceOut = "V" Then
            Select Case OutCurrentInd
                Case 0
                    ComPorts.SendComandToTxQueue("write,1,0.0")
                    txtAOut2.Text = "0.0"
                Case 1
                    ComPorts.SendComandToTxQueue("write,1,1.25")
                    txtAOut2.Text = "1.25"
                Case 2
                    ComPorts.SendComandToTxQueue("write,1,2.5")
                    txtAOut2.Text = "2.5"
                Case 3
                    ComPorts.SendComandToTxQueue("write,1,3.75")
                    txtAOut2.Text = "3.75"
                Case 4
                    ComPorts.SendComandToTxQueue("write,1,5.0")
                    txtAOut2.Text = "5.0"
                Case 5
                    ComPorts.SendComandToTxQueue("write,1,5.1")
                    txtAOut2.Text = "5.1"
            End Select
        Else
            Select Case OutCurrentInd
                Case 0
                    ComPorts.SendComandToTxQueue("write,2,0.0")
                    txtAOut2.Text = "0.0"
                Case 1
                    ComPorts.SendComandToTxQueue("write,2,4.0")
                    txtAOut2.Text = "4.0"
                Case 2
                    ComPorts.SendComandToTxQueue("write,2,8.0")
                    txtAOut2.Text = "8.0"
                Case 3
                    ComPorts.SendComandToTxQueue("write,2,12.0")
                    txtAOut2.Text = "12.0"
                Case 4
                    ComPorts.SendComandToTxQueue("write,2,16.0")
                    txtAOut2.Text = "16.0"
                Case 5
                    ComPorts.SendComandToTxQueue("write,2,20.0")
                    txtAOut2.Text = "20.0"
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Lets the user type an input offset by hand; digits, Backspace, '-' and '.' pass. On Enter, a
    ''' value of at least -50 and under 50 goes to register 58 in volt mode or 54 in mA mode. These
    ''' are the same registers the input calibration saves its offset to, so the typed value
    ''' replaces the saved one. What is sent is Val's result with at most six decimals, so
    ''' "-0.18751234" goes out as "-0.187512".
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyascii As Integer = Asc(e.KeyChar)
        If Not IsNumeric(Chr(keyascii)) And (keyascii <> 8) And (keyascii <> 45) And (keyascii <> 46) Then
            If keyascii = 13 Then
                If Val(TextBox1.Text) >= -50.0 And Val(TextBox1.Text) < 50.0 Then 'set offset
                    If AnalogInterfaceIn = "V" Then
                        ComPorts.SendComandToTxQueue("mw,58," & Val(TextBox1.Text).ToString("#0.######", Globalization.CultureInfo.InvariantCulture))
                    Else
                        ComPorts.SendComandToTxQueue("mw,54," & Val(TextBox1.Text).ToString("#0.######", Globalization.CultureInfo.InvariantCulture))
                    End If
                End If
            Else
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Same range as the Enter path in TextBox1_KeyPress. Text outside it is ignored without a
        ' message. The value checked, not the raw text, is what is sent.
        If (Val(TextBox1.Text) >= -50.0 And Val(TextBox1.Text) < 50.0) Then 'set offset
            If AnalogInterfaceIn = "V" Then
                ComPorts.SendComandToTxQueue("mw,58," & Val(TextBox1.Text).ToString("#0.######", Globalization.CultureInfo.InvariantCulture))
            Else
                ComPorts.SendComandToTxQueue("mw,54," & Val(TextBox1.Text).ToString("#0.######", Globalization.CultureInfo.InvariantCulture))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the output offset from TextBox2 without a calibration run. A value of at least -50 and
    ''' under 50 is rounded to six decimals, shown in lblOffsetV2 and written to register 56 (volt)
    ''' or 50 (mA), the registers Timer2 saves its offset to. Only the offset register is written;
    ''' the scale register is left alone.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If (Val(TextBox2.Text) >= -50.0 And Val(TextBox2.Text) < 50.0) Then
            Dim offset2 As Double
            offset2 = Val(TextBox2.Text)
            ' Example: "12.34567891" becomes "12.345679", and the same text is shown and sent.
            lblOffsetV2.Text = offset2.ToString("#0.######", Globalization.CultureInfo.InvariantCulture)
            If AnalogInterfaceOut = "V" Then  ' output 5 Vdc
                ComPorts.SendComandToTxQueue("mw,56," & lblOffsetV2.Text)
            Else
                ComPorts.SendComandToTxQueue("mw,50," & lblOffsetV2.Text)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same key filter as TextBox1_KeyPress, and Enter does what Button4 does, so both
    ''' routes write the same output offset register.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim offset2 As Double
        Dim keyascii As Integer = Asc(e.KeyChar)
        If Not IsNumeric(Chr(keyascii)) And (keyascii <> 8) And (keyascii <> 45) And (keyascii <> 46) Then
            If keyascii = 13 Then
                If (Val(TextBox2.Text) >= -50.0 And Val(TextBox2.Text) < 50.0) Then
                    offset2 = Val(TextBox2.Text)
                    lblOffsetV2.Text = offset2.ToString("#0.######", Globalization.CultureInfo.InvariantCulture)
                    If AnalogInterfaceOut = "V" Then
                        ComPorts.SendComandToTxQueue("mw,56," & lblOffsetV2.Text)
                    Else
                        ComPorts.SendComandToTxQueue("mw,50," & lblOffsetV2.Text)
                    End If
                End If
            Else
                keyascii = 0
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs input calibration one tick at a time; ProgCurrentInd picks the phase and
    ''' ACProgBarCounter counts ticks within it. Each tick stops the timer and starts it again only
    ''' while more ticks are due, so the dialogs shown here never overlap a second tick.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Timer3.Stop()

        ' Setup phase: reads the input and output types from the current device record, enables
        ' the matching start button and sets the unit labels. A type other than 'V' or 'M' leaves
        ' that side's button and interface string as they were.
        If ProgCurrentInd = 0 Then
            If ComPorts.allGiDevices(MainForm.CurDevInd).AInputType = "V" Then
                btnStartCal1.Enabled = True
                AnalogInterfaceIn = "V"
                Label3.Text = "Reading [Vdc]"
                GroupBox1.Text = "0-5Vdc Input Test"
                Label10.Text = "Test Value [" & ComPorts.allGiDevices(MainForm.CurDevInd).VolFlowUnits & "]"
            ElseIf ComPorts.allGiDevices(MainForm.CurDevInd).AInputType = "M" Then
                btnStartCal1.Enabled = True
                AnalogInterfaceIn = "M"
                Label3.Text = "Reading [mA]"
                GroupBox1.Text = "4-20 mA Input Test"
                Label10.Text = "Test Value [" & ComPorts.allGiDevices(MainForm.CurDevInd).VolFlowUnits & "]"
            End If
            If ComPorts.allGiDevices(MainForm.CurDevInd).AOutputType = "V" Then
                Button2.Enabled = True
                AnalogInterfaceOut = "V"
                Label6.Text = "Reading [Vdc]"
                GroupBox2.Text = "0-5Vdc Output Test"
                Label13.Text = "Test Value [Vdc]:"
            ElseIf ComPorts.allGiDevices(MainForm.CurDevInd).AOutputType = "M" Then
                AnalogInterfaceOut = "M"
                Button2.Enabled = True
                Label6.Text = "Reading [mA]"
                GroupBox2.Text = "4-20 mA Output Test"
                Label13.Text = "Test Value [mA]:"

            End If
            ' A run started right after load or Cancel spends its first tick here and starts
            ' reading on the next one.
            ProgCurrentInd = 1
            Timer3.Start()
        ElseIf ProgCurrentInd = 1 Then
            ' Full-scale phase: one "read,0" and one bar step per tick.
            ComPorts.SendComandToTxQueue("read,0")
            ProgressBar1.PerformStep()
            ACProgBarCounter = ACProgBarCounter + 1
            ' Here the counter runs from 2 to 10. When it reaches 10, the ninth read has been sent
            ' and the bar is full.
            If ACProgBarCounter < 10 Then
                Timer3.Start()
            Else
                ProgressBar1.Visible = False
                Label7.Visible = False
                Beep()
                ' The full-scale count is taken from lblSpanC1's text. Below 3000 the run aborts
                ' and the test is ended. The phase goes back to 1, so the next start skips setup.
                If (Val(lblSpanC1.Text) < 3000.0) Then
                    If AnalogInterfaceIn = "V" Then
                        MessageBox.Show("Analog 0-5 Vdc Input 100% F.S. ADC Counts are below 3000." & vbCrLf & "Check Input signal! Click [OK] to continue.")
                        GroupBox1.Enabled = True
                        btnStartCal1.Enabled = True
                        ProgCurrentInd = 1
                        ComPorts.SendComandToTxQueue("write,4,N") 'end analog input conditioning test
                    Else
                        MessageBox.Show("Analog 4-20mA Input 100% F.S. ADC Counts are below 3000." & vbCrLf & "Check Input signal! Click [OK] to continue.")
                        GroupBox1.Enabled = True
                        btnStartCal1.Enabled = True
                        ProgCurrentInd = 1
                        ComPorts.SendComandToTxQueue("write,4,N") 'end analog input conditioning test
                    End If
                    Exit Sub
                End If

                Dim Msg As String
                If AnalogInterfaceIn = "V" Then
                    Msg = "Apply 0.0 Vdc to the TIO input terminals!" & vbCrLf & "Click [OK] when done."
                Else
                    Msg = "Apply 4.0 mA to the TIO input terminals!" & vbCrLf & "Click [OK] when done."
                End If
                Dim mStyle As MsgBoxStyle = MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2
                Dim Title As String = "Click [OK] to calibrate, [Cancel] to Quit"

                Dim response As MsgBoxResult = MsgBox(Msg, mStyle, Title)
                ' OK starts the zero phase with a fresh counter and a bar reset to 1.
                If response = MsgBoxResult.Ok Then
                    ProgressBar1.Visible = True
                    ProgressBar1.Minimum = 1
                    ProgressBar1.Maximum = 10
                    ProgressBar1.Value = 1
                    ProgressBar1.Step = 1
                    ACProgBarCounter = 1
                    Timer3.Start()
                    Label7.Visible = True
                    ProgCurrentInd = 2
                Else
                    ' Cancel ends the input test and restores the controls. The phase is set to 1,
                    ' so the next run starts reading right away.
                    btnStartCal1.Enabled = True
                    ProgCurrentInd = 1
                    If ChannelNumber = 1 Then
                        GroupBox1.Enabled = True
                    Else
                        GroupBox2.Enabled = True
                    End If
                    ComPorts.SendComandToTxQueue("write,4,N") 'end analog input conditioning test
                End If
            End If
        Else
            ' Zero phase: the same nine reads as the full-scale phase, after which the zero count
            ' in lblOffsetC1 is checked.
            ComPorts.SendComandToTxQueue("read,0")
            ProgressBar1.PerformStep()
            ACProgBarCounter = ACProgBarCounter + 1
            If ACProgBarCounter < 10 Then
                Timer3.Start()
            Else
                ProgressBar1.Visible = False
                Label7.Visible = False

                Beep()
                ' Volt input needs a zero count of 500 or less. mA input needs a count from 500 to
                ' 1200.
                If AnalogInterfaceIn = "V" Then
                    If (Val(lblOffsetC1.Text) > 500.0) Then
                        MessageBox.Show("Analog 0-5 Vdc Input 0%F.S. ADC Counts are above 500." & vbCrLf & "Check Input signal! Click [OK] to continue.")
                        GroupBox1.Enabled = True
                        btnStartCal1.Enabled = True
                        ProgCurrentInd = 1
                        ComPorts.SendComandToTxQueue("write,4,N") 'end analog input conditioning test
                        Exit Sub
                    End If
                Else
                    If (Val(lblOffsetC1.Text) < 500.0 Or Val(lblOffsetC1.Text) > 1200.0) Then
                        MessageBox.Show("Analog 4-20mA Input 0% F.S. ADC Counts are outside of the range [500 - 1200]." & vbCrLf & "Check Input signal! Click [OK] to continue.")
                        GroupBox1.Enabled = True
                        btnStartCal1.Enabled = True
                        ProgCurrentInd = 1
                        ComPorts.SendComandToTxQueue("write,4,N") 'end analog input conditioning test
                        Exit Sub
                    End If
                End If
                ' aspan and aoffset map a count to 0 at the zero reading and to 1 at full scale:
                ' count * aspan + aoffset. Example: a span of 3800 and a zero of 600 give aspan =
                ' 1 / 3200 = 0.0003125 and aoffset = -0.1875, and 3800 * 0.0003125 - 0.1875 = 1.
                ' The checks above keep the divisor at 1800 or more, so it is never zero.
                Dim aoffset, aspan As Double
                aspan = 1.0 / (Val(lblSpanC1.Text) - Val(lblOffsetC1.Text))
                aoffset = -aspan * Val(lblOffsetC1.Text)
                ' Twelve decimals keep the span near 1/3200 whole, and the decimal point holds in
                ' any culture. The device receives these label texts.
                lblSpanV1.Text = aspan.ToString("#0.############", Globalization.CultureInfo.InvariantCulture)
                lblOffsetV1.Text = aoffset.ToString("#0.######", Globalization.CultureInfo.InvariantCulture)
                Dim Msg2 As String
                If AnalogInterfaceIn = "V" Then
                    Msg2 = "0-5 Vdc Input calibration has been completed!" & vbCrLf & "Click [OK] to save calibration parameters."
                Else
                    Msg2 = "4-20mA Input calibration has been completed!" & vbCrLf & "Click [OK] to save calibration parameters."
                End If
                Dim mStyle As MsgBoxStyle = MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2
                Dim Title As String = "Click [OK] to Save, [Cancel] to Quit"
                Dim response As MsgBoxResult = MsgBox(Msg2, mStyle, Title)
                ' OK writes the span and then the offset: registers 57 and 58 for volt input, 53
                ' and 54 for mA input. The test is then ended. The label texts are sent, so the
                ' device gets the rounded values shown.
                If response = MsgBoxResult.Ok Then
                    If AnalogInterfaceIn = "V" Then
                        ComPorts.SendComandToTxQueue("mw,57," & lblSpanV1.Text)
                        ComPorts.SendComandToTxQueue("mw,58," & lblOffsetV1.Text)
                    Else
                        ComPorts.SendComandToTxQueue("mw,53," & lblSpanV1.Text)
                        ComPorts.SendComandToTxQueue("mw,54," & lblOffsetV1.Text)
                    End If
                    If AnalogInterfaceIn = "V" Then
                        MessageBox.Show("Analog 0-5Vdc Input Calibration Parameters have been saved." & vbCrLf & "Click [OK] to continue.")
                        GroupBox1.Enabled = True
                        btnStartCal1.Enabled = True
                        ProgCurrentInd = 1
                    Else
                        MessageBox.Show("Analog 4-20mA Input Calibration Parameters have been saved." & vbCrLf & "Click [OK] to continue.")
                        GroupBox1.Enabled = True
                        btnStartCal1.Enabled = True
                        ProgCurrentInd = 1
                    End If
                    ComPorts.SendComandToTxQueue("write,4,N") 'end analog input conditioning test
                Else
                    ' Cancel writes nothing but leaves the computed values in the labels. The
                    ' input test is ended here only when channel 1 is selected; with channel 2,
                    ' the output group is re-enabled instead.
                    btnStartCal1.Enabled = True
                    ProgCurrentInd = 1
                    ProgressBar1.Visible = False
                    Label7.Visible = False
                    If ChannelNumber = 1 Then

                        GroupBox1.Enabled = True
                        ComPorts.SendComandToTxQueue("write,4,N") 'end analog input conditioning test
                    Else
                        GroupBox2.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub
End Class
