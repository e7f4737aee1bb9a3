' Parses two kinds of device reply text, "DI:" device-information replies and "S:" set-point
' replies, into the per-device records allGiDevices and allPiDevices. Each function splits the
' reply with InStr, Left and Mid: first at the ':' that ends the command name, then at each ','
' between fields. Most fields go to slot MainForm.CurDevInd, so that index has to name the
' replying device before a reply is passed in. Values are also copied into MainForm status labels,
' the CopyFilePanel and the EditConfig boxes, depending on MainForm flags. On the first missing
' field each function writes a console message and returns False; otherwise it returns True when
' the count of parsed fields equals the expected count.
Imports System.IO.Ports
Partial Public Class ComPorts
#Region "Module Data"
#End Region
#Region "Command Processor Function"
    '***************************************************************************
    ' Procedure:	Process_DI_Message
    ' Inputs:		Reply    
    ' Written:		3/20/2014
    '*****************************************************************************
    Friend Function Process_DI_Message(ByVal Reply As String) As Boolean
        Dim CommandSuccessful As Boolean
        CommandSuccessful = False
        Dim Delim As Integer
        Dim Field1, Remainder As String
        Dim ArgCount, MaxArgNum As Integer
        Dim tmpStr As String
        Dim valTmp As Double

 
        ' InStr is 1-based and returns 0 when ':' is absent. For "DI:250,MFC,...", Delim is 3, so
        ' Left gives "DI" and Mid from position 4 gives the field list.
        Delim = InStr(Reply, ":")

        Dim PanelClosed As Boolean
        ' Panel state is read once, before parsing, and reused for every panel label below.
        PanelClosed = (CopyFilePanel.panelInstance Is Nothing)
        ' Six comma-separated fields are expected: five end with a comma, and the last one runs to
        ' the end of the reply.
        MaxArgNum = 6
        If (Delim > 0) Then
            Field1 = Left(Reply, Delim - 1)
            If (Field1 = "DI") Then
                Remainder = Mid(Reply, Delim + 1)
                Delim = InStr(Remainder, ",")
                If (Delim > 0) Then
                    Field1 = Left(Remainder, Delim - 1)
                    ' Each field is stored as the raw text between delimiters, without checks,
                    ' before anything is displayed.
                    allGiDevices(MainForm.CurDevInd).FullScaleFlow = Field1
                    ' Val reads leading numeric characters and stops at the first one it can't
                    ' use, so "250" becomes 250 and is shown as "250.0" by the F1 format.
                    valTmp = Val(Field1)
                    tmpStr = valTmp.ToString("F1")

                    ' Status labels change in two cases: neither RunAllPIupdateActive nor
                    ' SyncAllActive is set, or SyncAllActive is set and CurDevIndexTmp equals
                    ' CurDevInd. With RunAllPIupdateActive set and SyncAllActive clear, no label
                    ' changes. The same test guards every label below.
                    If (MainForm.RunAllPIupdateActive = False) Then
                        If (MainForm.SyncAllActive = False) Then
                            MainForm.ToolStripStatusLabel12.Text = "FS: " & tmpStr & " L/min"
                        ElseIf (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                            MainForm.ToolStripStatusLabel12.Text = "FS: " & tmpStr & " L/min"
                        End If
                    Else
                        If (MainForm.SyncAllActive) Then
                            If (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                MainForm.ToolStripStatusLabel12.Text = "FS: " & tmpStr & " L/min"
                            End If
                        End If
                    End If

                    If (PanelClosed = False) Then
                        CopyFilePanel.GetInstance.lblMeterFullScale.Text = allGiDevices(MainForm.CurDevInd).FullScaleFlow
                    End If

                    ' The config editor boxes are filled only while EditConfig.ReadyToReadEE is
                    ' set. Full scale goes to box 3, low-flow cutoff to box 4 and power-on delay
                    ' to box 5.
                    If (EditConfig.ReadyToReadEE) Then
                        EditConfig.txtBoxes(3).Text = (allGiDevices(MainForm.CurDevInd).FullScaleFlow)
                    End If

                    ' Remainder is cut past the comma just used, so the next InStr finds the
                    ' following delimiter. ArgCount starts at the Integer default of 0.
                    Remainder = Mid(Remainder, Delim + 1)
                    ArgCount = ArgCount + 1
                    Delim = InStr(Remainder, ",")
                    If (Delim > 0) Then
                        Field1 = Left(Remainder, Delim - 1)
                        allGiDevices(MainForm.CurDevInd).DeviceFunction = Field1
                        If (MainForm.RunAllPIupdateActive = False) Then
                            If (MainForm.SyncAllActive = False) Then
                                MainForm.ToolStripStatusLabel10.Text = "Function: " & Field1
                            ElseIf (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                MainForm.ToolStripStatusLabel10.Text = "Function: " & Field1
                            End If
                        Else
                            If (MainForm.SyncAllActive) Then
                                If (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                    MainForm.ToolStripStatusLabel10.Text = "Function: " & Field1
                                End If
                            End If
                        End If


                        If (PanelClosed = False) Then
                            CopyFilePanel.GetInstance.lblDeviceFunction.Text = (allGiDevices(MainForm.CurDevInd).DeviceFunction)
                        End If

                        Remainder = Mid(Remainder, Delim + 1)
                        ArgCount = ArgCount + 1
                        Delim = InStr(Remainder, ",")
                        If (Delim > 0) Then
                            Field1 = Left(Remainder, Delim - 1)
                            ' The third field is stored as AInputType; the panel label below shows
                            ' the record's TPoption.
                            allGiDevices(MainForm.CurDevInd).AInputType = Field1
                            If (MainForm.RunAllPIupdateActive = False) Then
                                If (MainForm.SyncAllActive = False) Then
                                    MainForm.ToolStripStatusLabel13.Text = "A-Input: " & Field1
                                ElseIf (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                    MainForm.ToolStripStatusLabel13.Text = "A-Input: " & Field1
                                End If
                            Else
                                If (MainForm.SyncAllActive) Then
                                    If (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                        MainForm.ToolStripStatusLabel13.Text = "A-Input: " & Field1
                                    End If
                                End If
                            End If

                            If (PanelClosed = False) Then
                                CopyFilePanel.GetInstance.lblTPOption.Text = (allGiDevices(MainForm.CurDevInd).TPoption)
                            End If

                            Remainder = Mid(Remainder, Delim + 1)
                            ArgCount = ArgCount + 1
                            Delim = InStr(Remainder, ",")
                            If (Delim > 0) Then
                                Field1 = Left(Remainder, Delim - 1)
                                allGiDevices(MainForm.CurDevInd).AOutputType = Field1
                                If (MainForm.RunAllPIupdateActive = False) Then
                                    If (MainForm.SyncAllActive = False) Then
                                        MainForm.ToolStripStatusLabel14.Text = "A-Output: " & Field1
                                    ElseIf (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                        MainForm.ToolStripStatusLabel14.Text = "A-Output: " & Field1
                                    End If
                                Else
                                    If (MainForm.SyncAllActive) Then
                                        If (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                            MainForm.ToolStripStatusLabel14.Text = "A-Output: " & Field1
                                        End If
                                    End If
                                End If
                                ' The fourth field updates only the status label, with no panel or
                                ' editor output.
                                Remainder = Mid(Remainder, Delim + 1)
                                ArgCount = ArgCount + 1
                                Delim = InStr(Remainder, ",")
                                If (Delim > 0) Then
                                    Field1 = Left(Remainder, Delim - 1)
                                    allGiDevices(MainForm.CurDevInd).LowFlowCutOff = Field1
                                    If (MainForm.RunAllPIupdateActive = False) Then
                                        If (MainForm.SyncAllActive = False) Then
                                            MainForm.ToolStripStatusLabel15.Text = "LF CutOff: " & Field1 & "%FS"
                                        ElseIf (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                            MainForm.ToolStripStatusLabel15.Text = "LF CutOff: " & Field1 & "%FS"
                                        End If
                                    Else
                                        If (MainForm.SyncAllActive) Then
                                            If (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                                MainForm.ToolStripStatusLabel15.Text = "LF CutOff: " & Field1 & "%FS"
                                            End If
                                        End If
                                    End If
                                    If (EditConfig.ReadyToReadEE) Then
                                        EditConfig.txtBoxes(4).Text = (allGiDevices(MainForm.CurDevInd).LowFlowCutOff)
                                    End If

                                    ' After the fifth comma, everything left is the sixth field.
                                    ' For "DI:250,MFC,V,mA,2,10" that is "10"; any further commas
                                    ' would stay inside this value.
                                    Remainder = Mid(Remainder, Delim + 1)
                                    ArgCount = ArgCount + 1
                                    If (Len(Remainder) > 0) Then
                                        Field1 = Remainder
                                        allGiDevices(MainForm.CurDevInd).PowerOnDelay = Field1
                                        If (MainForm.RunAllPIupdateActive = False) Then
                                            If (MainForm.SyncAllActive = False) Then
                                                MainForm.ToolStripStatusLabel11.Text = "POD: " & Field1
                                            ElseIf (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                                MainForm.ToolStripStatusLabel11.Text = "POD: " & Field1
                                            End If
                                        Else
                                            If (MainForm.SyncAllActive) Then
                                                If (MainForm.CurDevIndexTmp = MainForm.CurDevInd) Then
                                                    MainForm.ToolStripStatusLabel11.Text = "POD: " & Field1
                                                End If
                                            End If
                                        End If

                                        If (EditConfig.ReadyToReadEE) Then
                                            EditConfig.txtBoxes(5).Text = (allGiDevices(MainForm.CurDevInd).PowerOnDelay)
                                        End If

                                        ' This sixth increment makes ArgCount reach MaxArgNum.
                                        ' Fields one to five were counted as each comma was
                                        ' passed.
                                        ArgCount = ArgCount + 1
                                    Else
                                        ' Each Else below reports which field was missing, counted
                                        ' from 1. It returns False, but fields parsed earlier have
                                        ' already been written to the record and the UI.
                                        Console.WriteLine("Argument#6 is missing")
                                        Return (CommandSuccessful)
                                    End If
                                Else
                                    Console.WriteLine("Argument#5 is missing")
                                    Return (CommandSuccessful)
                                End If
                            Else
                                Console.WriteLine("Argument#4 is missing")
                                Return (CommandSuccessful)
                            End If
                        Else
                            Console.WriteLine("Argument#3 is missing")
                            Return (CommandSuccessful)
                        End If
                    Else
                        Console.WriteLine("Argument#2 is missing")
                        Return (CommandSuccessful)
                    End If
                Else
                    Console.WriteLine("Argument#1 is missing")
                    Return (CommandSuccessful)
                End If
            Else
                ' Runs when the text before ':' is anything other than "DI"; the check is exact
                ' and case-sensitive.
                Console.WriteLine("Command is not: mi")
                Return (CommandSuccessful)
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return (CommandSuccessful)
        End If

        ' Every failure path above returns early, so reaching this test means all six fields were
        ' parsed.
        If (ArgCount = MaxArgNum) Then
            CommandSuccessful = True
        End If

        Return (CommandSuccessful)
    End Function
    '***************************************************************************
    ' Procedure:	Process_S_Message
    ' Inputs:		Reply    
    ' Written:		3/20/2014
    '*****************************************************************************
    Friend Function Process_S_Message(ByVal Reply As String) As Boolean
        Dim CommandSuccessful As Boolean
        CommandSuccessful = False
        Dim Delim As Integer
        Dim Field1, Field2, Remainder As String
        Dim ArgCount, MaxArgNum As Integer
        Dim ctrl_sp As Control
        Dim tmpDevID As Integer

        ' Same ':' split as Process_DI_Message; the command name must be exactly "S".
        Delim = InStr(Reply, ":")

        If (Delim > 0) Then
            Field1 = Left(Reply, Delim - 1)
            If (Field1 = "S") Then
                Remainder = Mid(Reply, Delim + 1)
                ' A reply with nothing after ':' fails as "Data Field #1 is missing".
                If (Len(Remainder) > 0) Then
                    ' The expected layout depends on myCommandInfo.NumOfArg. At 1 or below, the
                    ' whole remainder is one set-point value. Above 1, the reply must be
                    ' "value,S".
                    If (myCommandInfo.NumOfArg <= 1) Then
                        MaxArgNum = 1
                        ' During a run-all update with NumOfArg equal to 1, the value goes to slot
                        ' AllPI_SP_Index, and only while AllPISPRequest is set.
                        If (MainForm.RunAllPIupdateActive) Then
                            If (myCommandInfo.NumOfArg = 1) Then
                                If (MainForm.AllPISPRequest) Then
                                    allGiDevices(MainForm.AllPI_SP_Index).SavedSetPoint = Remainder
                                    allPiDevices(MainForm.AllPI_SP_Index).SetPoint = Remainder
                                    ' Clearing the flag means a later reply in the same run does
                                    ' not write to that slot again until the flag is set once
                                    ' more.
                                    MainForm.AllPISPRequest = False
                                End If
                            Else
                                ' During a run-all update with NumOfArg below 1, the value goes to
                                ' the current device instead.
                                allGiDevices(MainForm.CurDevInd).SavedSetPoint = Remainder
                                allPiDevices(MainForm.CurDevInd).SetPoint = Remainder
                            End If
                        Else
                            ' Outside a run-all update, the current device's set point changes
                            ' only when no mixture is active.
                            If (MainForm.MixtureActive = False) Then
                                allGiDevices(MainForm.CurDevInd).SavedSetPoint = Remainder
                                allPiDevices(MainForm.CurDevInd).SetPoint = Remainder
                            End If
                        End If
                        ' During a PI update the first set-point box shows the reply, unless the
                        ' focused control has TabIndex 50, in which case the box is left as it is.
                        If (MainForm.RunPIupdateActive) Then
                            ctrl_sp = MainForm.FindFocussedControl(MainForm)
                            If (ctrl_sp.TabIndex <> 50) Then
                                MainForm.SetPoint(0).Text = Remainder
                            End If
                        End If
                        ' With a mixture configuration loaded, the value is also stored for the
                        ' device chosen in the mixture's device-number control. That selector is
                        ' 1-based, so the value 3 maps to array index 2. Values below 1 give an
                        ' index below 0, and the write is skipped.
                        If (Mixture.MixtureConfLoaded) Then
                            ' Convert.ToInt32 rounds the control's value to the nearest integer
                            ' before the 1 is subtracted.
                            tmpDevID = Convert.ToInt32(Mixture.numDevNum(Mixture.MixDevInd).Value) - 1
                            If (tmpDevID >= 0) Then
                                allPiDevices(tmpDevID).SetPoint = Remainder
                                allGiDevices(tmpDevID).SavedSetPoint = Remainder
                            End If
                        End If
                    Else
                        ' In the two-field form, only allPiDevices gets the value; SavedSetPoint
                        ' is left unchanged.
                        MaxArgNum = 2
                        Delim = InStr(Remainder, ",")
                        If (Delim > 0) Then
                            ' For "S:42.5,S", Field2 is "S" and Field1 is "42.5". Field2 must be
                            ' exactly "S" for the value to be stored.
                            Field2 = Mid(Remainder, Delim + 1)
                            Field1 = Left(Remainder, Delim - 1)
                            If (Field2 = "S") Then
                                allPiDevices(MainForm.CurDevInd).SetPoint = Field1
                                ArgCount = ArgCount + 1
                            Else
                                Console.WriteLine("Data Field #3 is missing")
                                Return (CommandSuccessful)
                            End If
                        Else
                            Console.WriteLine("Data Field #2 is missing")
                            Return (CommandSuccessful)

                        End If
                    End If

                    ' This counts the first field for both layouts. Together with the count made
                    ' in the two-field branch, it brings ArgCount to 2 there; in the one-field
                    ' branch it brings it to 1.
                    ArgCount = ArgCount + 1
                Else
                    Console.WriteLine("Data Field #1 is missing")
                    Return (CommandSuccessful)
                End If
            Else
                Console.WriteLine("Command is not: S")
                Return (CommandSuccessful)
            End If
        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return (CommandSuccessful)
        End If

        ' With the early returns above, ArgCount equals MaxArgNum whenever control reaches this
        ' test.
        If (ArgCount = MaxArgNum) Then
            CommandSuccessful = True
        End If

        Return (CommandSuccessful)
    End Function

#End Region

End Class
