' Parses ASCII replies from flow devices into per-device records and mirrors the values onto
' whichever forms are open. Settings go into allGiDevices and live readings into allPiDevices,
' both indexed by MainForm.CurDevInd, so that index must point at the replying device before a
' Process_* method runs. Process_PS_Message and Process_READ_Message choose their parsing branch
' from myCommandInfo.Arguments(0), and the PS branches use NumOfArg to decide whether panel
' controls change, so that shared command state must describe the command that produced the reply.
' During synchronized all-device polling, Process_PI_Message also moves CurDevInd and
' strCurrentAddress on to the next device and restarts the read timer.
Partial Public Class ComPorts

    ''' <summary>
    ''' Describes the command last sent; the reply parsers read Arguments(0) to pick a branch and
    ''' NumOfArg to decide whether panel controls are refreshed.
    ''' </summary>
    Friend Structure CommandInfo
        Friend Command As String
        ''' <summary>
        ''' Compared with 1 or 2 in Process_PS_Message; panel controls change only when it equals
        ''' the count that branch checks for.
        ''' </summary>
        Friend NumOfArg As Integer
        ''' <summary>
        ''' Element 0 selects the parse path: a lowercase letter for PS replies, a register number
        ''' for read replies.
        ''' </summary>
        Friend Arguments() As String
        Friend ValidationField As String
    End Structure

    ''' <summary>
    ''' Settings are kept as reply text, apart from the flags and limits declared with other types.
    ''' RS485Address becomes the current address when polling moves to a device.
    ''' </summary>
    Public Structure DeviceGeneralInfo
        Public FullScaleFlow As String
        Public DeviceFunction As String
        Public TPoption As String
        Public AInputType As String
        Public AOutputType As String
        Public VolFlowUnits As String
        Public MassFlowUnits As String

        Public SavedSetPoint As String 'timed Write

        Public PresentOnBus As Boolean

        Public PowerOnDelay As String
        'Hardware Command class
        Public FlowUnitsConditions As String
        Public SerialNumber As String
        Public ModelNumber As String
        Public FlowingFluid As String
        Public UserTagNumber As String
        '-------------------------
        'FO command class
        Public FlowAlarmMode As String
        Public FlowAlarmPV As String
        Public HighFlowAlarmLimit As Double
        Public LowFlowAlarmLimit As Double
        Public FlowAlarmDelay As String
        Public FlowAlarmAudible As String
        Public FlowAlarmLatch As Boolean
        'RS485
        Public RS485Address As String
        '------------------------
        'SAL command class
        Public HighTempAlarmLimit As String
        Public LowTempAlarmLimit As String
        Public TempAlarmDelay As String
        Public TempAlarmLatch As Boolean
        '------------------------
        'PAL command class
        Public PresAlarmMode As String
        Public HighPresAlarmLimit As String
        Public LowPresAlarmLimit As String
        Public PresAlarmDelay As String
        Public PresAlarmLatch As Boolean
        'TON command class
        Public Total1Mode As String
        Public Total1PV As String
        Public Total1CountDirection As String
        Public StartTotal1atFlow As Double
        Public Total1VolLimit As Double
        Public Total1PODelay As String
        Public Total1AutoResetMode As Boolean
        Public Total1ARDelay As String
        Public Total1Locked As Boolean
        'TOT command class
        Public Total2Mode As String
        Public Total2PV As String
        Public StartTotal2atFlow As Double
        Public Total2VolLimit As Double
        Public Total2PODelay As String
        Public Total2AutoResetMode As Boolean
        Public Total2ARDelay As String
        Public Total2Locked As Boolean
        Public Total2CountDirection As String
        'PO command class
        Public POMode As String
        Public POStartFlow As String
        Public POUnitPerPulse As String
        Public POActiveTime As String
        ''--------------------------------
        'AO1 AO2 command class
        Public AO1PV As String
        Public AO1Value4mA As String
        Public AO1Value20mA As String
        Public AO2PV As String
        Public AO2Value4mA As String
        Public AO2Value20mA As String
        'FU command class
        Public VolFlowEUindex As String
        'DO1 DO2 command class
        Public DigOptOut1 As String
        Public DigOptOut2 As String
        'FRA command class
        Public PWM_NRF_NumSampl As String
        Public PWM_NRF_TimeLimit As String
        Public PWM_NRF_ErrorLimit As String
        Public PWM_VortexFreqSource As String
        Public PWM_PulseMeasureInt As String
        Public PWM_FlowDamping As String
        Public PWM_TurbWindow As String
        Public PWM_FlowLinearizer As String
        'SSR command class
        Public FFT_AttMode As String
        Public FFT_TargetLevel As String
        Public FFT_SampleRate As String
        Public FFT_TriggerLevel As String
        Public FFT_NoizeThresh As String
        Public FFT_Mode As String
        Public FFT_DampingMode As String
        Public LowFreqCutOff As String
        Public HighFreqCutOff As String
        Public CalibrationFactor As String
        Public LowFlowCutOff As String
        'FPR FDR command class
        Public FF_Type As String
        Public FF_Index As String
        Public FD_at_STD As String 'FDR
        Public GD_MolWaight As String ' GD command
        Public GD_CritTempF As String
        Public GD_CritPresPSIA As String
        Public GD_CritCompZc As String
        Public Other_Fluid_Name As String
        'SDR NDR ADR command class
        Public STD_T As String
        Public STD_P As String
        Public Normal_T As String
        Public Normal_P As String
        Public Actual_T As String
        Public Actual_P As String
        Public API_Dens As String
        Public MatedDeviceSerNumber As String
        Public API_K1 As String 'SDR
        Public OG_DensityMode As String ' OG command
        Public OG_Gr As String
        Public OG_G As String
        Public OG_CT As String
        Public OG_CP As String
        Public OG_CZ As String
        Public OG_MW As String
        'SD command class
        Public KFInternalIndexName As String
        Public UDUnitKfactor As String
        Public UDUnitTimeBase As String
        Public UDUnitUseDensity As String
        'KF command class
        Public KfactorMode As String
        Public KFInternalIndex As String
        Public KFUserDefindVal As String
        'SEL command class
        Public SEL_CI As String
        Public SEL_RC As String
        Public SEL_Date As String
        Public SEL_Time As String
        Public SEL_Code As String
        Public SEL_LM As String
        'LCD command class
        Public LCD_SM As String
        Public LCD_Mask As String
        Public LCD_ScreenTime As String
        ''' <summary>
        ''' Set from the text after "PSM:"; when the panel is open, "E" checks its first radio
        ''' button and any other value the second.
        ''' </summary>
        Public PSP_Mode As String
        ''' <summary>
        ''' Set from the text after "PSL:"; "E" checks the panel's fourth radio button, any other
        ''' value the third.
        ''' </summary>
        Public PSP_Loop As String
        ''' <summary>
        ''' True only when a PSC reply carries exactly "R"; any other data clears it.
        ''' </summary>
        Public PSP_RunFlag As Boolean
        ''' <summary>
        ''' Hex digit text from a PSA reply, stored even when the panel is closed; its bits 0 to 15
        ''' drive the panel's mask check boxes.
        ''' </summary>
        Public PSP_Mask As String 'MA response
        Public LCD_Contrast As String
        Public LCD_BackLight As String
        'LOG comamnd classes
        Public DL_StopCond As String 'LOGSC - Stop condition
        Public DL_CI As String
        'CA command class
        Public UserTagName As String
    End Structure
    '------------------------------------------------------------------------------
    Public Structure DeviceProcessInfo
        Public SetPoint As String   'A command
        ''' <summary>
        ''' The F reply value is also read as a percentage of a mixture device's maximum flow.
        ''' </summary>
        Public VolFlow As String   'Ql and F command
        Public MassFlow As String
        Public Total1HitLimit As Boolean 'static alarm value
        Public Total2HitLimit As Boolean
        Public FlowAlarmStatusHold As String
        ''' <summary>
        ''' Filled from the second comma field of a PI reply, and Total2Reading from the third.
        ''' </summary>
        Public Total1Reading As String    'T command
        Public Total2Reading As String
        Public FlowAlarmReading As String  'static alarm value
        ''' <summary>
        ''' Cleared back to zero whenever a complete PI reply arrives during synchronized all-device
        ''' polling.
        ''' </summary>
        Public AllPIErrorCounter As Integer
        Public ActuallyOnBus As Boolean
        'Diagnosic command
        Public DiagnosticEventReg As String '?D1
    End Structure
    '-----------------------------------------------------------------------------
    Friend Delegate Sub UserInterfaceDataEventHandler(ByVal action As String, ByVal formText As String, ByVal textColor As Color)
    Friend Delegate Function WriteToComPortDelegate(ByVal textToWrite As String) As Boolean

    ''' <summary>
    ''' Splits a reply of the form flow,total1,total2,alarm,diagnostic into the current device's
    ''' process record, one field per comma. For "12.5,100,200,0,0001" the values land in VolFlow,
    ''' Total1Reading, Total2Reading, FlowAlarmReading and DiagnosticEventReg, and FieldCount
    ''' reaches 5, the only count that returns True. A missing comma or an empty last field logs to
    ''' the console and returns False, with the earlier fields already stored.
    ''' </summary>
    Friend Function Process_PI_Message(ByVal Reply As String) As Boolean
        Dim FieldCount As Integer

        Dim Field As String
        Dim Delimiter As String
        Dim index As Integer
        Dim ArgNumExpect As Integer = 5

        Process_PI_Message = False
        Delimiter = ","

        ' InStr is 1-based and returns 0 when the comma is absent, so Left(Reply, index - 1) takes
        ' the text before it and Mid(Reply, index + 1) the rest.
        index = InStr(Reply, Delimiter)
        If index > 0 Then
            Field = Left(Reply, index - 1)
            allPiDevices(MainForm.CurDevInd).VolFlow = Field

            Reply = Mid(Reply, index + 1)
            FieldCount = FieldCount + 1
            index = InStr(Reply, Delimiter)
            If index > 0 Then
                Field = Left(Reply, index - 1)
                allPiDevices(MainForm.CurDevInd).Total1Reading = Field

                Reply = Mid(Reply, index + 1)
                FieldCount = FieldCount + 1
                index = InStr(Reply, Delimiter)
                If index > 0 Then
                    Field = Left(Reply, index - 1)
                    allPiDevices(MainForm.CurDevInd).Total2Reading = Field

                    Reply = Mid(Reply, index + 1)
                    FieldCount = FieldCount + 1
                    index = InStr(Reply, Delimiter)
                    If index > 0 Then
                        Field = Left(Reply, index - 1)
                        allPiDevices(MainForm.CurDevInd).FlowAlarmReading = Field

                        Reply = Mid(Reply, index + 1)
                        FieldCount = FieldCount + 1
                        ' Everything after the fourth comma is kept as one value, so any further
                        ' commas stay inside DiagnosticEventReg.
                        If Len(Reply) > 0 Then
                            allPiDevices(MainForm.CurDevInd).DiagnosticEventReg = Reply
                            FieldCount += 1
                            ' The poll advance runs only when both flags are set; otherwise the
                            ' reply is stored and no next device is selected.
                            If MainForm.RunAllPIupdateActive = True Then
                                If MainForm.AllDevSynchronized = True Then
                                    MainForm.TableLayoutPanel1.SuspendLayout()
                                    ' Layout is suspended while the table is rebuilt so the panel
                                    ' lays out once rather than per change.
                                    MainForm.PITable = MainForm.GetAllPITable
                                    MainForm.TableLayoutPanel1.ResumeLayout()

                                    Dim ndx As Integer
                                    ' Every device label is reset to the first tag label's
                                    ' background before the column being polled is highlighted.
                                    Dim Col0 As Color = MainForm.TagName(0).BackColor
                                    For ndx = 0 To MainForm.TableLayoutPanel1.RowCount - 1
                                        MainForm.DeviceNum(ndx).BackColor = Col0
                                        MainForm.DeviceNum(ndx).ForeColor = Color.Black
                                    Next
                                    MainForm.DeviceNum(MainForm.AllDev).BackColor = Color.Blue  ' mark column that being updated
                                    MainForm.DeviceNum(MainForm.AllDev).ForeColor = Color.White
                                    ' Puts the log button 14 pixels below the table's bottom edge,
                                    ' since the table height can change after the rebuild.
                                    Dim TabLocBtnPILogControl As Integer = MainForm.TableLayoutPanel1.Location.Y + MainForm.TableLayoutPanel1.Height + 14
                                    MainForm.btnPILogControl.Location = New Point(14, TabLocBtnPILogControl)

                                    If allPiDevices(MainForm.CurDevInd).AllPIErrorCounter > 0 Then allPiDevices(MainForm.CurDevInd).AllPIErrorCounter = 0
                                    ' Advances round-robin through the polling list: with
                                    ' TotalPIDev = 3, AllDev goes 0, 1, 2 and then back to 0, and
                                    ' the wrap sets AllPIallRead to mark a full pass.
                                    If MainForm.AllDev < MainForm.TotalPIDev - 1 Then
                                        MainForm.AllDev += 1
                                    Else
                                        MainForm.AllDev = 0 'first device
                                        MainForm.AllPIallRead = True
                                    End If
                                    ' AllDev is a position in the polling list, while CurDevInd is
                                    ' the device-array index it maps to; both device arrays are
                                    ' read through CurDevInd.
                                    MainForm.CurDevInd = MainForm.AllPIDevIndexes(MainForm.AllDev)
                                    ' CurDevInd and strCurrentAddress are both switched to the
                                    ' next device before the timer is restarted.
                                    MainForm.strCurrentAddress = allGiDevices(MainForm.CurDevInd).RS485Address
                                    MainForm.tmrAllPIRead.Start()
                                End If
                            End If
                        Else
                            Console.WriteLine("Argument#5 is missing")
                            Exit Function
                        End If
                    Else
                        Console.WriteLine("Argument#4 is missing")
                        Exit Function
                    End If
                Else
                    Console.WriteLine("Argument#3 is missing")
                    Exit Function
                End If
            Else
                Console.WriteLine("Argument#2 is missing")
                Exit Function
            End If
        Else
            Console.WriteLine("Delimiter ',' is missing")
            Exit Function
        End If
        'end of device's PI message
        If FieldCount = ArgNumExpect Then
            Process_PI_Message = True
        End If
    End Function

    ''' <summary>
    ''' Handles replies shaped "PS&lt;letter&gt;:&lt;data&gt;", taking the expected prefix from
    ''' myCommandInfo.Arguments(0): "m" mode, "l" loop, "c" run flag, "p" one set point entry, "a"
    ''' mask. Each branch stores the data in the current device's general record and, when the
    ''' data-log panel exists and NumOfArg matches, mirrors it onto the panel. Each branch expects
    ''' one field; if Arguments(0) matches no case, both counts stay zero and the reply is accepted.
    ''' </summary>
    Friend Function Process_PS_Message(ByVal Reply As String) As Boolean
        Dim strCommand, strTemp, dataField As String  'this cmd response come from PSM ? R64
        Dim dataInt As Integer
        Dim indx, leng As Integer
        Dim FieldCount, ArgNumExpect As Integer
        Dim validate, bitValue As Integer
        Dim strDelimiter As String
        Dim MaskString As String
        Dim messageOk As Boolean
        Dim PanelClosed As Boolean = False

        messageOk = False
        strDelimiter = ":"
        ' Checked once up front so GetInstance is called only when a panel instance already
        ' exists.
        PanelClosed = DataLog_Panel.panelInstance Is Nothing
        Select Case myCommandInfo.Arguments(0)
            Case "m"
                ArgNumExpect = 1
                indx = InStr(Reply, strDelimiter)
                If indx > 0 Then
                    strCommand = Left(Reply, indx - 1)
                    If strCommand = "PSM" Then
                        dataField = Mid(Reply, indx + 1)
                        If Len(dataField) > 0 Then
                            allGiDevices(MainForm.CurDevInd).PSP_Mode = dataField   'PSMode
                            ' Panel radio buttons change only when the sent command had exactly
                            ' one argument.
                            If myCommandInfo.NumOfArg = 1 Then
                                If PanelClosed = False Then
                                    If dataField = "E" Then
                                        DataLog_Panel.GetInstance.RadioButton1.Checked = True
                                    Else
                                        DataLog_Panel.GetInstance.RadioButton2.Checked = True
                                    End If
                                End If
                            End If
                            FieldCount += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return messageOk
                        End If
                    Else
                        Console.WriteLine("Command is not: PS,M")
                        Return messageOk
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return messageOk
                End If
                '
            Case "l"
                ArgNumExpect = 1
                indx = InStr(Reply, strDelimiter)
                If indx > 0 Then
                    strCommand = Left(Reply, indx - 1)
                    If strCommand = "PSL" Then
                        dataField = Mid(Reply, indx + 1)
                        If Len(dataField) > 0 Then   'PSLoop
                            allGiDevices(MainForm.CurDevInd).PSP_Loop = dataField
                            If myCommandInfo.NumOfArg = 1 Then
                                If PanelClosed = False Then
                                    If dataField = "E" Then
                                        DataLog_Panel.GetInstance.RadioButton4.Checked = True
                                    Else
                                        DataLog_Panel.GetInstance.RadioButton3.Checked = True
                                    End If
                                End If
                            End If
                            FieldCount += 1
                        Else
                            Console.WriteLine("Data Field #1is missing")
                            Return messageOk
                        End If
                    Else
                        Console.WriteLine("Command is not: PS,L")
                        Return messageOk
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return messageOk
                End If
                '
            Case "c"
                ArgNumExpect = 1
                indx = InStr(Reply, strDelimiter)
                If indx > 0 Then
                    strCommand = Left(Reply, indx - 1)
                    If strCommand = "PSC" Then
                        dataField = Mid(Reply, indx + 1)
                        If Len(dataField) > 0 Then   'PSCtrl
                            ' Any data other than "R", including lowercase "r", clears the run
                            ' flag.
                            If dataField = "R" Then  'PSRunFlag
                                allGiDevices(MainForm.CurDevInd).PSP_RunFlag = True
                            Else
                                allGiDevices(MainForm.CurDevInd).PSP_RunFlag = False
                            End If

                            If myCommandInfo.NumOfArg = 1 Then
                                If PanelClosed = False Then
                                    If dataField = "R" Then
                                        DataLog_Panel.GetInstance.CheckBox1.Checked = True
                                    Else
                                        DataLog_Panel.GetInstance.CheckBox1.Checked = False
                                    End If
                                End If
                            End If
                            FieldCount += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return messageOk
                        End If
                    Else
                        Console.WriteLine("Command is not: PS,C")
                        Return messageOk
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return messageOk
                End If
                '
            Case "p"
                ArgNumExpect = 1
                indx = InStr(Reply, strDelimiter)
                If indx > 0 Then
                    ' The reply puts a two-character set point number between "PSP" and the colon,
                    ' so cutting two characters before the colon isolates the prefix: for
                    ' "PSP03:50.0,10", indx is 6, strCommand is "PSP", MaskString is "PSP03" and
                    ' dataField becomes "03".
                    strCommand = Left(Reply, indx - 3)
                    MaskString = Left(Reply, indx - 1)
                    If strCommand = "PSP" Then
                        dataField = Mid(MaskString, 4)
                        If Len(dataField) > 0 Then  'SetPointNumber
                            ' Set point numbers are 1-based in the reply and 0-based in
                            ' PSPsetPoint and PSPtime, so "03" writes slot 2; a number of 0 or
                            ' non-numeric text stores nothing but still counts as the field.
                            If CInt(Val(dataField)) > 0 Then
                                Dim SP_Num As Integer = CInt(Val(dataField)) - 1
                                dataField = Mid(Reply, indx + 1)
                                strDelimiter = ","
                                ' The text after the colon is split at its first comma into set
                                ' point and time, e.g. "50.0,10" gives "50.0" and "10"; an empty
                                ' time part is rejected.
                                indx = InStr(dataField, strDelimiter)
                                If indx > 0 Then
                                    MaskString = Left(dataField, indx - 1)   'SP
                                    strTemp = Mid(dataField, indx + 1)  ' Time
                                    If Len(strTemp) > 0 Then
                                        PSPsetPoint(SP_Num) = MaskString
                                        PSPtime(SP_Num) = strTemp
                                        ' The panel's set point and time boxes refresh only when
                                        ' the sent command had two arguments.
                                        If myCommandInfo.NumOfArg = 2 Then
                                            If PanelClosed = False Then
                                                DataLog_Panel.GetInstance.SPText(SP_Num).Text = PSPsetPoint(SP_Num)
                                                DataLog_Panel.GetInstance.TimeText(SP_Num).Text = PSPtime(SP_Num)
                                            End If
                                        End If
                                    Else
                                        Console.WriteLine("Data Field #3 is missing")
                                        Return messageOk
                                    End If
                                Else
                                    Console.WriteLine("Data Field #2 is missing")
                                    Return messageOk
                                End If
                            End If
                            FieldCount += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return messageOk
                        End If
                    Else
                        Console.WriteLine("Command is not: PS,P")
                        Return messageOk
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return messageOk
                End If
                '
            Case "a"
                ArgNumExpect = 1
                indx = InStr(Reply, strDelimiter)
                If indx > 0 Then
                    strCommand = Left(Reply, indx - 1)
                    If strCommand = "PSA" Then
                        dataField = Mid(Reply, indx + 1)
                        If Len(dataField) > 0 Then   'PsMask
                            allGiDevices(MainForm.CurDevInd).PSP_Mask = dataField
                            If PanelClosed = False Then
                                ' convert dataField into Hexadecimal value 
                                MaskString = "&H" & dataField
                                If myCommandInfo.NumOfArg = 1 Then
                                    validate = CInt(MaskString)
                                    ' Tests bits 0 to 15 in turn with a shifted mask; for 5, boxes
                                    ' 0 and 2 are checked and the other fourteen cleared, and bits
                                    ' above 15 are ignored.
                                    For dataInt = 0 To 15
                                        leng = 1 << dataInt
                                        bitValue = leng And validate
                                        If bitValue > 0 Then
                                            DataLog_Panel.GetInstance.chkMask(dataInt).Checked = True
                                        Else
                                            DataLog_Panel.GetInstance.chkMask(dataInt).Checked = False
                                        End If
                                    Next dataInt
                                End If
                            End If
                            FieldCount += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return messageOk
                        End If
                    Else
                        Console.WriteLine("Command is not: PS,A")
                        Return messageOk
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return messageOk
                End If
        End Select

        If FieldCount = ArgNumExpect Then
            messageOk = True
        End If
        Return messageOk
    End Function

    ''' <summary>
    ''' Routes a diagnostic read reply by the numeric register in myCommandInfo.Arguments(0).
    ''' Register 0 also feeds the analog-output calibration dialog, registers below 11 are shown as
    ''' whole text on the diagnostic form, and 12 and 14 have their own handling. The function
    ''' result is never assigned True, so callers receive False on every path.
    ''' </summary>
    Friend Function Process_READ_Message(ByVal Reply As String) As Boolean   'Diagnostic Class read(10)...
        Dim dataInt As Integer
        Dim strDelimiter, dataField As String

        Process_READ_Message = False
        strDelimiter = "="
        ' Val yields 0 for non-numeric text, so such an argument takes the register 0 path.
        dataInt = CInt(Val(myCommandInfo.Arguments(0)))
        If dataInt = 0 Then
            If AnalogOutCalDialog.FormAILoaded = True Then
                strDelimiter = ":"
                Dim indx As Integer
                indx = InStr(Reply, strDelimiter)
                ' Takes the second comma field after the colon, so for "X:a,b,c" the label gets
                ' "b"; a reply with fewer than two commas after the colon changes nothing.
                If indx > 0 Then
                    dataField = Mid(Reply, indx + 1)
                    strDelimiter = ","
                    indx = InStr(dataField, strDelimiter)
                    If indx > 0 Then
                        Dim strTemp As String
                        strTemp = Mid(dataField, indx + 1)
                        indx = InStr(strTemp, strDelimiter)
                        If indx > 0 Then
                            dataField = Left(strTemp, indx - 1)
                            ' ProgCurrentInd of 1 sends the value to the span label; any other
                            ' value sends it to the offset label.
                            If AnalogOutCalDialog.ProgCurrentInd = 1 Then
                                AnalogOutCalDialog.lblSpanC1.Text = dataField
                            Else
                                AnalogOutCalDialog.lblOffsetC1.Text = dataField
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If Diagnostic.FormCompLoaded = True Then
            ' Registers 0 to 10 index lblDescr directly, and register 4 is also copied to the ADU
            ' status label.
            If dataInt < 11 Then
                Diagnostic.lblDescr(dataInt).Text = Reply
                If dataInt = 4 Then
                    Diagnostic.lblADUstatus.Text = Reply
                End If
            Else
                Select Case dataInt  ' from 11 to 14
                    Case 11
                    Case 12
                        Diagnostic.lblADUstatus.Text = Reply
                    Case 13
                    Case 14
                        ' dataInt is reused here as the position of "=", so the register number is
                        ' gone after this line; the reply must look like "RTD=<value>", and a
                        ' missing "=", another prefix or an empty value logs and exits.
                        dataInt = InStr(Reply, strDelimiter)
                        If dataInt > 0 Then
                            dataField = Left(Reply, dataInt - 1)
                            If dataField = "RTD" Then
                                dataField = Mid(Reply, dataInt + 1)
                                If Len(dataField) > 0 Then
                                    If CInt(Val(dataField)) = 0 Then
                                    Else              'PenddingCalibration
                                    End If
                                Else
                                    Console.WriteLine("Argument#1 is missing")
                                    Exit Function
                                End If
                            Else
                                Console.WriteLine("Command is not: read,14")
                                Exit Function
                            End If
                        Else
                            Console.WriteLine("Delimiter '=' is missing")
                            Exit Function
                        End If
                End Select
            End If
        End If

    End Function

    ''' <summary>
    ''' Treats the whole reply as the current volume flow and stores it in the current device's
    ''' process record. The value also goes to the calibration dialog's input label when that dialog
    ''' is loaded, and during a mixture run it is turned into a flow rate for the selected mixture
    ''' device. An empty reply logs and returns False; any non-empty reply returns True.
    ''' </summary>
    Friend Function Process_F_Message(ByVal Reply As String) As Boolean
        Dim FieldCount As Integer
        Dim messageOk As Boolean

        messageOk = False
        Dim ArgNumExpect As Integer = 1
        If Len(Reply) > 0 Then   'VolFlow
            allPiDevices(MainForm.CurDevInd).VolFlow = Reply

            If AnalogOutCalDialog.FormAILoaded = True Then
                AnalogOutCalDialog.lblInputEU.Text = Reply
            End If
            If MainForm.MixtureActive = True Then
                Dim devIndx As Integer
                ' numDevNum holds a 1-based device number, so subtracting 1 gives the index into
                ' the mixture label arrays.
                devIndx = Convert.ToInt32(Mixture.numDevNum(Mixture.MixDevInd).Value) - 1
                ' The reply is read as percent of the device's maximum flow: with a maximum of 200
                ' and reply "25", 200 * 25 / 100 = 50, shown as "50.0" by the format string.
                Mixture.lblCurFlowRate(devIndx).Text = Format(Val(Mixture.lblMaxFlow(devIndx).Text) * Val(Reply) / 100, "###0.0####")
            End If
            FieldCount += 1
        Else
            Console.WriteLine("Data Field is missing")
            Return messageOk
        End If

        If FieldCount = ArgNumExpect Then
            messageOk = True
        End If
        Return messageOk
    End Function
End Class
