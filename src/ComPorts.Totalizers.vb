' Parses one totalizer reply, laid out as a header, a colon and then data, and copies its fields
' into device records and, when they are open, into the Total1Panel or Total2Panel forms.
' Process_T_Message does not read the reply to decide what it is. It takes the totalizer number
' from myCommandInfo.Arguments(0) and the reply type letter from Arguments(1), and it checks
' NumOfArg before parsing. Each reply type walks the text with InStr, Left and Mid and counts the
' fields it accepts. Some replies also end synchronisation states or drive MainForm table rows and
' timers. The caller sees only the Boolean result, which is True when the counted fields equal the
' number expected for that reply type.
Imports System.IO.Ports
Imports System.IO.Stream
Imports System.Math
Partial Public Class ComPorts

    ''' <summary>
    ''' Returns True when the reply yields the number of fields its type expects. myCommandInfo must
    ''' already describe the command this reply answers, because its arguments, not the reply,
    ''' choose the branch and the totalizer whose fields are written. Records and panels are updated
    ''' one field at a time during parsing, so a reply that fails partway leaves its earlier fields
    ''' written.
    ''' </summary>
    Friend Function Process_T_Message(ByVal Reply As String) As Boolean
        Dim trimmed As String
        Dim MixedData As String
        Dim Delim As String
        Dim PosDelim As Integer
        Dim AutoResetMode As Boolean
        Dim Total1PanelClosed As Boolean
        Dim Total2PanelClosed As Boolean
        ' Holds the text chosen for the count-direction combo box. In the mixed-data branch it is
        ' later reused to park the rest of the reply while MixedData is borrowed for the units
        ' string.
        Dim CountDirection As String
        ' Set by each reply type before parsing and compared with FieldCount at the end; it stays
        ' 0 when no branch sets it.
        Dim ExpectedFields As Integer
        ' Incremented once for each accepted field; as an Integer local it starts at 0.
        Dim FieldCount As Integer

        ' The function name serves as the return value, so falling through to End Function gives
        ' False unless the final comparison sets True. The explicit Return False statements leave
        ' at once.
        Process_T_Message = False
        ' The colon separates the header, such as T1S, from its data. The mixed-data branch later
        ' switches Delim to comma, then slash, then back to comma.
        Delim = ":"
        Total1PanelClosed = False
        Total2PanelClosed = False
        ' Panel state is sampled once, on entry. Total1PanelClosed or Total2PanelClosed is True when
        ' that panel had no instance.
        ' In that case every panel update below is skipped for it, and only the device records are
        ' written.
        If Total1Panel.panelInstance Is Nothing Then
            Total1PanelClosed = True
        End If
        If Total2Panel.panelInstance Is Nothing Then
            Total2PanelClosed = True
        End If

        ' Val reads the leading number of the first argument, so "1" gives 1 and non-numeric text
        ' gives 0, which falls to Case Else. Every branch below treats TotalizerNum = 1 as
        ' totalizer 1 and any other value as totalizer 2 when it picks record fields and panels.
        Dim TotalizerNum As Integer = CInt(Val(myCommandInfo.Arguments(0)))

        Select Case TotalizerNum
            Case 1, 2                                  'MixedData Message ,T,S
                ' The second argument picks the reply layout. Each case checks NumOfArg, sets
                ' ExpectedFields, and then checks that the header before the colon names this
                ' reply type. The header may name either totalizer number; only TotalizerNum
                ' decides which record is written.
                Select Case myCommandInfo.Arguments(1)
                    Case "s"                                   'Mixed Data messages ,T,s or ,T,S
                        ' The mixed-data reply carries seven comma-separated fields: mode, count
                        ' direction, start flow, volume limit, power-on delay, auto-reset mode and
                        ' auto-reset delay. For example, "T1S:E,0,2.5,100.0,010,1,030" passes
                        ' every step and ends with FieldCount = 7.
                        If myCommandInfo.NumOfArg = 2 Then     'Check if the Message contains 2 arguments
                            ExpectedFields = 7
                            ' InStr is 1-based and returns 0 when the colon is absent. For
                            ' "T1S:..." it returns 4, so Left(Reply, 3) is the header and
                            ' Mid(Reply, 5) is the data.
                            PosDelim = InStr(Reply, Delim)
                            If PosDelim > 0 Then
                                trimmed = Left(Reply, PosDelim - 1)
                                If trimmed = "T1S" Or trimmed = "T2S" Then
                                    MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading
                                    Delim = ","
                                    ' Each field is the text before the next comma. MixedData is
                                    ' then cut to whatever follows that comma, so every step looks
                                    ' only at the front of the remaining text.
                                    PosDelim = InStr(MixedData, Delim)         'Find First Coma delimiter
                                    If PosDelim > 0 Then
                                        trimmed = Left(MixedData, PosDelim - 1)  'Totalizer mode
                                        If TotalizerNum = 1 Then
                                            ' The mode is stored as raw text. The panel radio
                                            ' button is checked only for exactly "E", so any other
                                            ' letter clears it.
                                            allGiDevices(MainForm.CurDevInd).Total1Mode = trimmed
                                            If Total1PanelClosed = False Then
                                                If trimmed = "E" Then
                                                    Total1Panel.GetInstance.RadioButton1.Checked = True
                                                Else
                                                    Total1Panel.GetInstance.RadioButton1.Checked = False
                                                End If
                                            End If

                                        Else
                                            ' Totalizer 2 takes the same path with its own record
                                            ' fields and Total2Panel.
                                            allGiDevices(MainForm.CurDevInd).Total2Mode = trimmed
                                            If Total2PanelClosed = False Then
                                                If trimmed = "E" Then
                                                    Total2Panel.GetInstance.RadioButton1.Checked = True
                                                Else
                                                    Total2Panel.GetInstance.RadioButton1.Checked = False
                                                End If
                                            End If
                                        End If
                                        ' This drops the mode and its comma, so "E,0,2.5,..."
                                        ' becomes "0,2.5,...". FieldCount then counts the mode.
                                        MixedData = Mid(MixedData, PosDelim + 1)   'Get rid of the heading
                                        FieldCount = FieldCount + 1
                                        ' The count direction must be followed by a comma. Without
                                        ' one, only the mode has been stored.
                                        PosDelim = InStr(MixedData, Delim)
                                        If PosDelim > 0 Then
                                            trimmed = Left(MixedData, PosDelim - 1)  'Count direction
                                            ' Val("0") is 0, which gives Count Up; any nonzero
                                            ' value gives Count Down. Text that does not start
                                            ' with a number also reads as 0 and so counts up.
                                            If Val(trimmed) = 0.0 Then
                                                CountDirection = "Count Up"
                                            Else
                                                CountDirection = "Count Down"
                                            End If
                                            If TotalizerNum = 1 Then
                                                ' The record keeps the raw digit, not the label
                                                ' shown in the panel's combo box.
                                                allGiDevices(MainForm.CurDevInd).Total1PV = trimmed
                                                If Total1PanelClosed = False Then
                                                    Total1Panel.GetInstance.cmbFlowAlarmPV.SelectedItem = CountDirection
                                                End If
                                            Else
                                                allGiDevices(MainForm.CurDevInd).Total2PV = trimmed
                                                If Total2PanelClosed = False Then
                                                    Total2Panel.GetInstance.cmbFlowAlarmPV.SelectedItem = CountDirection
                                                End If
                                                ' Only a totalizer 2 reply reaches this block, and
                                                ' only after its second field. A current-device sync
                                                ' therefore ends as soon as totalizer 2's count
                                                ' direction arrives, even if later fields in the
                                                ' same reply turn out to be missing. Ending it
                                                ' clears the flag and re-enables the menu and
                                                ' toolbar.
                                                If MainForm.SyncCurrentActive Then
                                                    MainForm.SyncCurrentActive = False
                                                    MainForm.MenuStrip1.Enabled = True
                                                    MainForm.ToolStrip1.Enabled = True
                                                    ' While the single-device PI view is running, the
                                                    ' live table is rebuilt for one device and its
                                                    ' setpoint box is refilled from allPiDevices, not
                                                    ' from this reply. The PI read timer is then enabled
                                                    ' and started, and the current flow alarm reading is
                                                    ' copied into FAlarmStatusHold.
                                                    If MainForm.RunPIupdateActive Then
                                                        MainForm.TotalPIDev = 1
                                                        MainForm.InitializeTableLayoutCurrent()
                                                        MainForm.SetPoint(0).Text = allPiDevices(MainForm.CurDevInd).SetPoint
                                                        MainForm.tmrPIRead.Enabled = True
                                                        MainForm.tmrPIRead.Start()
                                                        MainForm.FAlarmStatusHold = allPiDevices(MainForm.CurDevInd).FlowAlarmReading
                                                    End If

                                                End If
                                                ' During a sync of all devices, this reply marks the
                                                ' current device as present on the bus, copies its
                                                ' flow alarm reading into the hold field, clears
                                                ' both hit-limit flags and starts tmrSincAll. These
                                                ' writes go to allPiDevices, while the parsed fields
                                                ' go to allGiDevices, both indexed by CurDevInd.
                                                If MainForm.SyncAllActive Then
                                                    allPiDevices(MainForm.CurDevInd).ActuallyOnBus = True
                                                    allPiDevices(MainForm.CurDevInd).FlowAlarmStatusHold = allPiDevices(MainForm.CurDevInd).FlowAlarmReading
                                                    allPiDevices(MainForm.CurDevInd).Total1HitLimit = False
                                                    allPiDevices(MainForm.CurDevInd).Total2HitLimit = False
                                                    ' tmrSincAll is started only after totalizer 2's
                                                    ' count direction has been parsed, not after the
                                                    ' full reply.
                                                    MainForm.tmrSincAll.Start()
                                                End If

                                            End If
                                            ' Cut past the count direction, so "0,2.5,100.0,..."
                                            ' becomes "2.5,100.0,...".
                                            MixedData = Mid(MixedData, PosDelim + 1)
                                            FieldCount = FieldCount + 1
                                            ' Start flow must also be followed by a comma.
                                            PosDelim = InStr(MixedData, Delim)
                                            If PosDelim > 0 Then
                                                trimmed = Left(MixedData, PosDelim - 1)  'Start flow
                                                If TotalizerNum = 1 Then
                                                    ' Start flow is stored as a number via Val. The
                                                    ' panel shows that stored number converted back with
                                                    ' CStr, not the reply text, so the shown text can
                                                    ' differ from the reply, for instance by losing
                                                    ' trailing zeros.
                                                    allGiDevices(MainForm.CurDevInd).StartTotal1atFlow = Val(trimmed)
                                                    If Total1PanelClosed = False Then
                                                        Total1Panel.GetInstance.txtAlarmHFL.Text = CStr(allGiDevices(MainForm.CurDevInd).StartTotal1atFlow)

                                                    End If
                                                Else
                                                    allGiDevices(MainForm.CurDevInd).StartTotal2atFlow = Val(trimmed)
                                                    If Total2PanelClosed = False Then
                                                        Total2Panel.GetInstance.txtAlarmHFL.Text = CStr(allGiDevices(MainForm.CurDevInd).StartTotal2atFlow)

                                                    End If
                                                End If
                                                MixedData = Mid(MixedData, PosDelim + 1)
                                                FieldCount = FieldCount + 1
                                                ' If the volume limit has no comma after it, parsing
                                                ' stops with three fields counted, so the result is
                                                ' False.
                                                PosDelim = InStr(MixedData, Delim)
                                                If PosDelim > 0 Then
                                                    trimmed = Left(MixedData, PosDelim - 1)  'Volume limit
                                                    ' The volume limit is counted here, before its value
                                                    ' is stored. The remainder, which still starts with
                                                    ' the volume limit, is parked in CountDirection
                                                    ' because MixedData is about to hold the units
                                                    ' string. Delim switches to slash for that lookup.
                                                    FieldCount = FieldCount + 1
                                                    CountDirection = MixedData
                                                    Delim = "/"
                                                    If TotalizerNum = 1 Then
                                                        ' The record gets the numeric value, while the panel
                                                        ' text box gets the raw text of the field.
                                                        allGiDevices(MainForm.CurDevInd).Total1VolLimit = Val(trimmed)
                                                        If Total1PanelClosed = False Then
                                                            Total1Panel.GetInstance.txtAlarmLFL.Text = trimmed
                                                            ' The unit label is the part of VolFlowUnits before
                                                            ' the first slash, so a units string such as "L/min"
                                                            ' shows "L" on both labels. Without a slash, both
                                                            ' labels get the literal text "%*s". This lookup
                                                            ' runs only while the panel is open.
                                                            MixedData = allGiDevices(MainForm.CurDevInd).VolFlowUnits
                                                            PosDelim = InStr(MixedData, Delim)
                                                            If PosDelim > 0 Then
                                                                trimmed = Left(MixedData, PosDelim - 1)
                                                                Total1Panel.GetInstance.lblTVEU.Text = trimmed
                                                                Total1Panel.GetInstance.lblLFU.Text = trimmed
                                                            Else
                                                                Total1Panel.GetInstance.lblTVEU.Text = "%*s"
                                                                Total1Panel.GetInstance.lblLFU.Text = "%*s"
                                                            End If
                                                        End If
                                                    Else
                                                        allGiDevices(MainForm.CurDevInd).Total2VolLimit = Val(trimmed)
                                                        If Total2PanelClosed = False Then
                                                            Total2Panel.GetInstance.txtAlarmLFL.Text = trimmed
                                                            MixedData = allGiDevices(MainForm.CurDevInd).VolFlowUnits
                                                            PosDelim = InStr(MixedData, Delim)
                                                            If PosDelim > 0 Then
                                                                trimmed = Left(MixedData, PosDelim - 1)
                                                                Total2Panel.GetInstance.lblTVEU.Text = trimmed
                                                                Total2Panel.GetInstance.lblLFU.Text = trimmed
                                                            Else
                                                                Total2Panel.GetInstance.lblTVEU.Text = "%*s"
                                                                Total2Panel.GetInstance.lblLFU.Text = "%*s"
                                                            End If
                                                        End If
                                                    End If
                                                    ' Restoring the parked remainder undoes the units
                                                    ' lookup, and Delim goes back to comma. The restore
                                                    ' runs whether or not the lookup ran.
                                                    MixedData = CountDirection
                                                    Delim = ","
                                                    PosDelim = InStr(MixedData, Delim)
                                                    ' The restored text still begins with the volume
                                                    ' limit, so this finds its comma again and skips it:
                                                    ' "100.0,010,1,030" becomes "010,1,030".
                                                    If PosDelim > 0 Then
                                                        MixedData = Mid(MixedData, PosDelim + 1)
                                                        PosDelim = InStr(MixedData, Delim)
                                                        If PosDelim > 0 Then
                                                            ' The power-on delay must be followed by a comma. It
                                                            ' is stored as raw text, so leading zeros such as
                                                            ' "010" are kept.
                                                            FieldCount = FieldCount + 1
                                                            trimmed = Left(MixedData, PosDelim - 1)  'Power-on delay

                                                            If TotalizerNum = 1 Then
                                                                allGiDevices(MainForm.CurDevInd).Total1PODelay = trimmed

                                                                If Total1PanelClosed = False Then
                                                                    Total1Panel.GetInstance.txtPODelay.Text = trimmed

                                                                End If
                                                            Else
                                                                allGiDevices(MainForm.CurDevInd).Total2PODelay = trimmed
                                                                If Total2PanelClosed = False Then
                                                                    Total2Panel.GetInstance.txtPODelay.Text = trimmed

                                                                End If
                                                            End If
                                                            ' Cut past the power-on delay, leaving the
                                                            ' auto-reset mode and delay, for example "1,030".
                                                            MixedData = Mid(MixedData, PosDelim + 1)

                                                            PosDelim = InStr(MixedData, Delim)
                                                            ' The auto-reset mode must be followed by the comma
                                                            ' that introduces the last field.
                                                            If PosDelim > 0 Then
                                                                FieldCount = FieldCount + 1
                                                                trimmed = Left(MixedData, PosDelim - 1)  'Auto reset mode

                                                                ' As with count direction, 0 or non-numeric text
                                                                ' means auto-reset is off, and any nonzero number
                                                                ' means it is on.
                                                                If Val(trimmed) = 0.0 Then
                                                                    AutoResetMode = False
                                                                Else
                                                                    AutoResetMode = True
                                                                End If
                                                                If TotalizerNum = 1 Then
                                                                    allGiDevices(MainForm.CurDevInd).Total1AutoResetMode = AutoResetMode
                                                                    If Total1PanelClosed = False Then
                                                                        Total1Panel.GetInstance.chbARMode.Checked = AutoResetMode

                                                                    End If
                                                                Else
                                                                    allGiDevices(MainForm.CurDevInd).Total2AutoResetMode = AutoResetMode
                                                                    If Total2PanelClosed = False Then
                                                                        Total2Panel.GetInstance.chbARMode.Checked = AutoResetMode

                                                                    End If
                                                                End If

                                                                ' The last field is everything after the auto-reset
                                                                ' mode's comma, and no closing delimiter is needed,
                                                                ' so "030" is taken whole. An empty remainder, as in
                                                                ' a reply that ends with a comma, counts as missing.
                                                                MixedData = Mid(MixedData, PosDelim + 1)
                                                                If Len(MixedData) > 0 Then
                                                                    FieldCount = FieldCount + 1
                                                                    If TotalizerNum = 1 Then
                                                                        ' Stored as raw text, so leading zeros stay.
                                                                        allGiDevices(MainForm.CurDevInd).Total1ARDelay = MixedData
                                                                        If Total1PanelClosed = False Then
                                                                            Total1Panel.GetInstance.txtARDelay.Text = MixedData
                                                                        End If

                                                                    Else
                                                                        allGiDevices(MainForm.CurDevInd).Total2ARDelay = MixedData
                                                                        If Total2PanelClosed = False Then
                                                                            Total2Panel.GetInstance.txtARDelay.Text = MixedData
                                                                        End If

                                                                    End If

                                                                Else
                                                                    ' Every failure in this branch only logs to the
                                                                    ' console and falls through. FieldCount then stays
                                                                    ' below 7, so the function returns False. Fields
                                                                    ' parsed before the failure remain written to the
                                                                    ' record and panel.
                                                                    Console.WriteLine("Last data field is missing")

                                                                End If

                                                            Else
                                                                Console.WriteLine("Sixth data field is missing")

                                                            End If

                                                        Else
                                                            Console.WriteLine("Fifth data field is missing")

                                                        End If

                                                    Else
                                                        Console.WriteLine("Fifth data field is missing")

                                                    End If

                                                Else
                                                    Console.WriteLine("Fourth data field is missing")

                                                End If

                                            Else
                                                Console.WriteLine("Third ',' delimiter is missing")

                                            End If

                                        Else
                                            Console.WriteLine("Second ',' delimiter is missing")

                                        End If
                                    Else
                                        Console.WriteLine("First ',' delimiter is missing")

                                    End If
                                Else
                                    ' The header before the colon was neither T1S nor T2S, so no
                                    ' field has been written.
                                    Console.WriteLine("Wrong argument #1")

                                End If
                            Else
                                ' The reply has no colon, so nothing has been stored.
                                Console.WriteLine("Delimiter ':' is missing")

                            End If
                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If

                    ' The enable/disable reply has a single field, the mode letter after "T1:" or
                    ' "T2:", as in "T1:E". Unlike the other layouts, its header does not include
                    ' the reply-type letter.
                    Case "E", "D"                      'Parsing as Totalizer #1 is Enable  ,T,1,E
                        If myCommandInfo.NumOfArg = 2 Then
                            ExpectedFields = 1
                            PosDelim = InStr(Reply, Delim)
                            If PosDelim > 0 Then
                                trimmed = Left(Reply, PosDelim - 1)
                                If trimmed = "T1" Or trimmed = "T2" Then
                                    MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                    ' An empty mode after the colon returns False at once, before
                                    ' any record or display changes.
                                    If Len(MixedData) > 0 Then
                                        If TotalizerNum = 1 Then
                                            If MainForm.RunAllPIupdateActive Then
                                                ' During the all-devices update, the reply belongs
                                                ' to the device and table row held in
                                                ' AllPI_TM1_Index and AllPI_TM1_RowIndex, not to
                                                ' CurDevInd. If no request is pending, nothing is
                                                ' stored at all. Clearing the flag afterwards keeps
                                                ' a second reply from overwriting that row.
                                                If MainForm.AllPI_TM1_Request Then
                                                    allGiDevices(MainForm.AllPI_TM1_Index).Total1Mode = MixedData
                                                    ' Only exactly "D" paints the cell red and shows
                                                    ' "D". Any other mode text paints it green-yellow
                                                    ' and shows "E", whatever text was stored.
                                                    If MixedData = "D" Then
                                                        MainForm.Tot1OnOff(MainForm.AllPI_TM1_RowIndex).BackColor = Color.Red
                                                        MainForm.Tot1OnOff(MainForm.AllPI_TM1_RowIndex).Text = "D"
                                                    Else
                                                        MainForm.Tot1OnOff(MainForm.AllPI_TM1_RowIndex).BackColor = Color.GreenYellow
                                                        MainForm.Tot1OnOff(MainForm.AllPI_TM1_RowIndex).Text = "E"
                                                    End If
                                                    MainForm.AllPI_TM1_Request = False
                                                End If
                                            Else
                                                ' Outside the all-devices update, the mode is stored
                                                ' for the currently selected device.
                                                allGiDevices(MainForm.CurDevInd).Total1Mode = MixedData
                                            End If

                                            ' Row 0 of Tot1OnOff is repainted during the PI update
                                            ' unless a current-device sync is running. This check
                                            ' is separate from the branch above, so during an
                                            ' all-devices update both the tracked row and row 0
                                            ' can change.
                                            If MainForm.RunPIupdateActive Then
                                                If MainForm.SyncCurrentActive = False Then
                                                    If MixedData = "D" Then
                                                        MainForm.Tot1OnOff(0).BackColor = Color.Red
                                                        MainForm.Tot1OnOff(0).Text = "D"
                                                    Else
                                                        MainForm.Tot1OnOff(0).BackColor = Color.GreenYellow
                                                        MainForm.Tot1OnOff(0).Text = "E"
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Totalizer 2 mirrors the block above with its own
                                            ' request flag, device index and row index, so replies
                                            ' for the two totalizers are tracked separately during
                                            ' the all-devices update.
                                            If MainForm.RunAllPIupdateActive Then
                                                If MainForm.AllPI_TM2_Request Then
                                                    allGiDevices(MainForm.AllPI_TM2_Index).Total2Mode = MixedData
                                                    If MixedData = "D" Then
                                                        MainForm.Tot2OnOff(MainForm.AllPI_TM2_RowIndex).BackColor = Color.Red
                                                        MainForm.Tot2OnOff(MainForm.AllPI_TM2_RowIndex).Text = "D"
                                                    Else
                                                        MainForm.Tot2OnOff(MainForm.AllPI_TM2_RowIndex).BackColor = Color.GreenYellow
                                                        MainForm.Tot2OnOff(MainForm.AllPI_TM2_RowIndex).Text = "E"
                                                    End If
                                                    MainForm.AllPI_TM2_Request = False
                                                End If
                                            Else
                                                allGiDevices(MainForm.CurDevInd).Total2Mode = MixedData
                                            End If

                                            If MainForm.RunPIupdateActive Then
                                                If MainForm.SyncCurrentActive = False Then
                                                    If MixedData = "D" Then
                                                        MainForm.Tot2OnOff(0).BackColor = Color.Red
                                                        MainForm.Tot2OnOff(0).Text = "D"
                                                    Else
                                                        MainForm.Tot2OnOff(0).BackColor = Color.GreenYellow
                                                        MainForm.Tot2OnOff(0).Text = "E"
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' One field is counted for any non-empty mode, including
                                        ' one that is neither E nor D, so such a reply still
                                        ' returns True.
                                        FieldCount = FieldCount + 1
                                    Else
                                        Console.WriteLine("Argument#1 is missing")
                                        ' Unlike the mixed-data branch, failures in this branch
                                        ' return False at once.
                                        Return False
                                    End If
                                Else
                                    Console.WriteLine("Command is not: PA,E or PA,D")
                                    Return False
                                End If
                            Else
                                Console.WriteLine("Delimiter ':' is missing")
                                Return False

                            End If
                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If

                    Case "c"
                        ' This reply type requires exactly four command arguments. Any other count
                        ' only logs, leaving FieldCount at 0 so the final check fails.
                        If myCommandInfo.NumOfArg = 4 Then
                            ' The start-and-limit reply carries two comma-separated fields after
                            ' "T1C:" or "T2C:". For example, "T1C:2.5,100.0" stores start flow 2.5
                            ' and volume limit 100.0 and counts 2. Only the device record changes;
                            ' no panel is updated here.
                            ExpectedFields = 2
                            PosDelim = InStr(Reply, Delim)
                            If PosDelim > 0 Then
                                trimmed = Left(Reply, PosDelim - 1)
                                If trimmed = "T1C" Or trimmed = "T2C" Then
                                    MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                    Delim = ","
                                    PosDelim = InStr(MixedData, Delim)         'Find First Coma delimiter
                                    If PosDelim > 0 Then
                                        trimmed = Left(MixedData, PosDelim - 1)   'S,18.76;
                                        If TotalizerNum = 1 Then
                                            ' Start flow is stored before the limit is checked, so
                                            ' "T1C:2.5," stores 2.5, counts 1 and then returns
                                            ' False.
                                            allGiDevices(MainForm.CurDevInd).StartTotal1atFlow = Val(trimmed)
                                        Else
                                            allGiDevices(MainForm.CurDevInd).StartTotal2atFlow = Val(trimmed)
                                        End If
                                        ' The limit is all text after the first comma, so any
                                        ' further commas stay in it, and Val reads only its
                                        ' leading number.
                                        trimmed = Mid(MixedData, PosDelim + 1)
                                        FieldCount = FieldCount + 1
                                        If Len(trimmed) > 0 Then
                                            If TotalizerNum = 1 Then
                                                allGiDevices(MainForm.CurDevInd).Total1VolLimit = Val(trimmed)
                                            Else
                                                allGiDevices(MainForm.CurDevInd).Total2VolLimit = Val(trimmed)
                                            End If
                                            FieldCount = FieldCount + 1
                                        Else
                                            Console.WriteLine("Data Field #2 is missing")
                                            Return False
                                        End If
                                    Else
                                        ' Without a comma, nothing is stored and FieldCount stays
                                        ' 0 against 2, so the result is False.
                                        Console.WriteLine("First ',' delimiter is missing")

                                    End If
                                Else
                                    ' A header other than T1C or T2C writes nothing and leaves
                                    ' FieldCount at 0.
                                    Console.WriteLine("Command is not: T,1,C, or T,2,C")

                                End If

                            Else
                                Console.WriteLine("Delimiter ':' is missing")

                            End If

                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If

                    Case "p"

                        ' The power-on delay reply needs exactly three command arguments and
                        ' carries one field, such as "T1P:010". The field is stored as raw text in
                        ' the device record only.
                        If myCommandInfo.NumOfArg = 3 Then      ' ,T,1,P,0,000;10.876
                            ExpectedFields = 1
                            PosDelim = InStr(Reply, Delim)
                            If PosDelim > 0 Then
                                trimmed = Left(Reply, PosDelim - 1)
                                If trimmed = "T1P" Or trimmed = "T2P" Then
                                    MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                    ' An empty value returns False at once. The other failures
                                    ' here only log and fall through, which leaves FieldCount at 0
                                    ' against ExpectedFields 1, so they also return False.
                                    If Len(MixedData) > 0 Then
                                        FieldCount = FieldCount + 1
                                        If TotalizerNum = 1 Then
                                            allGiDevices(MainForm.CurDevInd).Total1PODelay = MixedData
                                        Else
                                            allGiDevices(MainForm.CurDevInd).Total2PODelay = MixedData
                                        End If

                                    Else
                                        Console.WriteLine("Data Field #1 is missing")
                                        Return False
                                    End If

                                Else
                                    Console.WriteLine("Command is not: T,1,P, or T,2,P")

                                End If
                            Else
                                Console.WriteLine("Delimiter ':' is missing")

                            End If

                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If


                    Case "r"                                    ',T,1,R,+22.3456;
                        ' The reading reply carries the accumulated total as text, such as
                        ' "T1R:+22.3456". It is stored unparsed, sign included, in allPiDevices
                        ' rather than allGiDevices, and it is shown on the open panel.
                        If myCommandInfo.NumOfArg = 2 Then
                            ExpectedFields = 1
                            PosDelim = InStr(Reply, Delim)
                            If PosDelim > 0 Then
                                trimmed = Left(Reply, PosDelim - 1)
                                If trimmed = "T1R" Or trimmed = "T2R" Then
                                    MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                    If Len(MixedData) > 0 Then
                                        If TotalizerNum = 1 Then
                                            allPiDevices(MainForm.CurDevInd).Total1Reading = MixedData
                                            If Total1PanelClosed = False Then
                                                Total1Panel.GetInstance.lblToalReading.Text = MixedData
                                            End If
                                        Else
                                            allPiDevices(MainForm.CurDevInd).Total2Reading = MixedData
                                            If Total2PanelClosed = False Then
                                                Total2Panel.GetInstance.lblToalReading.Text = MixedData
                                            End If
                                        End If
                                        ' The field is counted after the store, so a non-empty
                                        ' reading always gives 1 and a True result.
                                        FieldCount = FieldCount + 1
                                    Else
                                        Console.WriteLine("Argument#1 is missing")
                                        Return False
                                    End If
                                Else
                                    Console.WriteLine("Command is not: PA,E or PA,D")
                                    Return False
                                End If
                            Else
                                Console.WriteLine("Delimiter ':' is missing")
                                Return False

                            End If
                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If

                    Case "i"                                    ',T,1,I,030;
                        ' The auto-reset delay reply needs three command arguments and stores its
                        ' single field as raw text, so "T1I:030" keeps "030". No panel is updated.
                        If myCommandInfo.NumOfArg = 3 Then
                            ExpectedFields = 1
                            PosDelim = InStr(Reply, Delim)
                            If PosDelim > 0 Then
                                trimmed = Left(Reply, PosDelim - 1)
                                If trimmed = "T1I" Or trimmed = "T2I" Then
                                    MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                    If Len(MixedData) > 0 Then
                                        FieldCount = FieldCount + 1
                                        If TotalizerNum = 1 Then
                                            allGiDevices(MainForm.CurDevInd).Total1ARDelay = MixedData
                                        Else
                                            allGiDevices(MainForm.CurDevInd).Total2ARDelay = MixedData
                                        End If
                                    Else
                                        Console.WriteLine("Data Field #1 is missing")
                                        Return False
                                    End If
                                Else
                                    Console.WriteLine("Command is not: T,1,I, or T,2,I")

                                End If
                            Else
                                Console.WriteLine("Delimiter ':' is missing")

                            End If

                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If
                    Case "a"                                    ',T,1,A,0;
                        ' The auto-reset mode reply turns its field into a Boolean: "T1A:0" stores
                        ' False and "T1A:1" stores True. Non-numeric text also gives False,
                        ' through Val.
                        If myCommandInfo.NumOfArg = 3 Then
                            ExpectedFields = 1
                            PosDelim = InStr(Reply, Delim)
                            If PosDelim > 0 Then
                                trimmed = Left(Reply, PosDelim - 1)
                                If trimmed = "T1A" Or trimmed = "T2A" Then
                                    MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                    If Len(MixedData) > 0 Then
                                        FieldCount = FieldCount + 1
                                        If Val(MixedData) = 0.0 Then
                                            AutoResetMode = False
                                        Else
                                            AutoResetMode = True
                                        End If
                                        If TotalizerNum = 1 Then
                                            allGiDevices(MainForm.CurDevInd).Total1AutoResetMode = AutoResetMode
                                        Else
                                            allGiDevices(MainForm.CurDevInd).Total2AutoResetMode = AutoResetMode
                                        End If
                                    Else
                                        Console.WriteLine("Data Field #1 is missing")
                                        Return False
                                    End If
                                Else
                                    Console.WriteLine("Command is not: T,1,A, or T,2,A")

                                End If
                            Else
                                Console.WriteLine("Delimiter ':' is missing")

                            End If

                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If

                    Case "m"                                'T,1,M,U or T,2,M,D Count Up or Count Down

                        ' The count-direction reply stores its field exactly as given, such as
                        ' "T1M:U". Unlike the mixed-data branch, it applies no numeric conversion
                        ' or label and does not touch any panel.
                        If myCommandInfo.NumOfArg = 3 Then
                            ExpectedFields = 1
                            PosDelim = InStr(Reply, Delim)
                            If PosDelim > 0 Then
                                trimmed = Left(Reply, PosDelim - 1)
                                If trimmed = "T1M" Or trimmed = "T2M" Then
                                    MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                    If Len(MixedData) > 0 Then
                                        ' The count direction goes to the record of the
                                        ' totalizer the command named.
                                        If TotalizerNum = 1 Then
                                            allGiDevices(MainForm.CurDevInd).Total1CountDirection = MixedData
                                        Else
                                            allGiDevices(MainForm.CurDevInd).Total2CountDirection = MixedData
                                        End If
                                        FieldCount = FieldCount + 1
                                    Else
                                        Console.WriteLine("Data Field #1 is missing")
                                        Return False
                                    End If
                                Else
                                    Console.WriteLine("Command is not: T,1,M, or T,2,M")

                                End If
                            Else
                                Console.WriteLine("Delimiter ':' is missing")

                            End If
                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If

                    Case "z"                                   'Message can be 'T1Z' or 'T2Z'
                        If myCommandInfo.NumOfArg = 2 Then
                            ExpectedFields = 0
                            ' A bare "T1Z" or "T2Z" is the reset acknowledgement and zeroes both
                            ' the stored and the shown reading. This path counts no field, so with
                            ' ExpectedFields = 0 it returns True. A reply with data after ":" counts
                            ' one field and therefore returns False, even though it is handled.
                            If Reply = "T1Z" Or Reply = "T2Z" Then
                                ' The reading is reset to the text "0.0" in allPiDevices, the same
                                ' text form in which the R reply stores readings.
                                If TotalizerNum = 1 Then
                                    allPiDevices(MainForm.CurDevInd).Total1Reading = "0.0"
                                    If Total1PanelClosed = False Then
                                        Total1Panel.GetInstance.lblToalReading.Text = "0.0"
                                    End If
                                Else
                                    allPiDevices(MainForm.CurDevInd).Total2Reading = "0.0"
                                    If Total2PanelClosed = False Then
                                        Total2Panel.GetInstance.lblToalReading.Text = "0.0"
                                    End If
                                End If
                            Else
                                ' Any reply other than the bare acknowledgement must use the colon
                                ' form, such as "T1Z:LOCKED".
                                PosDelim = InStr(Reply, Delim)
                                If PosDelim > 0 Then
                                    trimmed = Left(Reply, PosDelim - 1)
                                    If trimmed = "T1Z" Or trimmed = "T2Z" Then
                                        MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                        If Len(MixedData) > 0 Then
                                            ' Only the exact text LOCKED raises the red
                                            ' DisplayStatus message through UserInterfaceData. Any
                                            ' other data is counted with no further action.
                                            If MixedData = "LOCKED" Then
                                                If TotalizerNum = 1 Then
                                                    RaiseEvent UserInterfaceData("DisplayStatus", "Can Not Reset! Totalizer #1 is LOCKED", Color.Red)
                                                Else
                                                    RaiseEvent UserInterfaceData("DisplayStatus", "Can Not Reset! Totalizer #2 is LOCKED", Color.Red)
                                                End If
                                            End If
                                            FieldCount = FieldCount + 1
                                        Else
                                            Console.WriteLine("Argument#1 is missing")
                                            ' This explicit Return False is needed. ExpectedFields is 0
                                            ' for this reply type, so falling through to the final
                                            ' check would report success.
                                            Return False
                                        End If
                                    Else
                                        Console.WriteLine("Command is not: PA,E or PA,D")
                                        Return False
                                    End If
                                Else
                                    Console.WriteLine("Delimiter ':' is missing")
                                    ' Return False here for the same reason: with ExpectedFields = 0,
                                    ' the final comparison alone would give True.
                                    Return False

                                End If
                            End If
                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If

                    Case "b"                                   'Message can be 'T1B' or 'T2B'
                        If myCommandInfo.NumOfArg = 2 Then
                            ExpectedFields = 0
                            ' A bare "T1B" or "T2B" acknowledges a restore and returns True. If
                            ' totalizer 1's panel is open, RestoreCompleted is set and its Timer1
                            ' is started; totalizer 2's open panel gets only RestoreCompleted.
                            ' With the panel closed nothing changes, and the result is still True.
                            If Reply = "T1B" Or Reply = "T2B" Then
                                If TotalizerNum = 1 Then
                                    If Total1PanelClosed = False Then
                                        Total1Panel.GetInstance.RestoreCompleted = True
                                        Total1Panel.GetInstance.Timer1.Start()
                                    End If
                                Else
                                    If Total2PanelClosed = False Then
                                        Total2Panel.GetInstance.RestoreCompleted = True
                                    End If
                                End If

                            Else
                                ' As in the reset branch, any other restore reply must use the
                                ' colon form, such as "T1B:LOCKED".
                                PosDelim = InStr(Reply, Delim)
                                If PosDelim > 0 Then
                                    trimmed = Left(Reply, PosDelim - 1)
                                    If trimmed = "T1B" Or trimmed = "T2B" Then
                                        MixedData = Mid(Reply, PosDelim + 1)    'Get rid of the heading, Only mode data left
                                        If Len(MixedData) > 0 Then
                                            ' LOCKED raises the red restore-refused message. Any
                                            ' non-empty data counts one field, which gives False
                                            ' against ExpectedFields 0.
                                            If MixedData = "LOCKED" Then
                                                If TotalizerNum = 1 Then
                                                    RaiseEvent UserInterfaceData("DisplayStatus", "Can Not Restore! Totalizer #1 is LOCKED", Color.Red)
                                                Else
                                                    RaiseEvent UserInterfaceData("DisplayStatus", "Can Not Restore! Totalizer #2 is LOCKED", Color.Red)
                                                End If
                                            End If
                                            FieldCount = FieldCount + 1
                                        Else
                                            Console.WriteLine("Argument#1 is missing")
                                            ' As with reset, ExpectedFields is 0 here, so only this
                                            ' Return False keeps the result False.
                                            Return False
                                        End If
                                    Else
                                        Console.WriteLine("Command is not: PA,E or PA,D")
                                        Return False
                                    End If
                                Else
                                    Console.WriteLine("Delimiter ':' is missing")
                                    ' Without this Return False, a reply with no ":" would pass
                                    ' the final check, because FieldCount and ExpectedFields are both
                                    ' 0.
                                    Return False

                                End If
                            End If
                        Else
                            Console.WriteLine("Wrong number of arguments")

                        End If

                End Select

            ' Totalizer numbers other than 1 or 2 only log, and no record or panel is written.
            Case Else
                Console.WriteLine("Wrong value of arguments #0")
        End Select

        ' The result is True exactly when FieldCount equals the ExpectedFields set by the matched reply
        ' type. Both start at 0.
        If FieldCount = ExpectedFields Then
            ' Only paths that fall through reach this check; the early Return False exits skip it.
            Process_T_Message = True
        End If

    End Function

End Class
