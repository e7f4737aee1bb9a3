' Parses one device reply for the flow alarm command held in myCommandInfo, stores the parsed
' values on the device records and refreshes the alarm display. Process_A_Message picks a branch
' from the command's first argument, checks the argument count and the reply's header before the
' ":", then peels off comma-separated values in order. Values go to allGiDevices or allPiDevices
' at MainForm.CurDevInd, except during the all-device update, which writes to
' MainForm.AllPI_Alm_Index. FlowAlarmPanel controls change only when the panel existed at entry.
' The "s" branch reads FlowAlarmReading, which only the "r" branch stores, so a reading request
' should come before a setup request.
Imports System.IO.Ports

Partial Public Class ComPorts

    ''' <summary>
    ''' Reply is the raw response text, checked against the command in myCommandInfo. The function
    ''' returns True only when a setup ("s") or conditions ("c") reply yields exactly its expected
    ''' field count. Any other branch, or any reply that fails a check, returns False. Every failure
    ''' path logs to the console and returns at once, so fields parsed before the failure stay
    ''' stored.
    ''' </summary>
    Friend Function Process_A_Message(ByVal Reply As String) As Boolean
        Dim ReturnValue As Boolean = False
        Dim Field As String
        Dim Rest As String
        Dim Delimiter As String
        Dim ExpectedNum As Integer
        Dim CommaInd As Integer
        Dim FieldCount As Integer
        Dim PanelClosed As Boolean

        ' Every reply first splits its header from its values at ":". The "s" and "c" branches
        ' then reuse Delimiter as "," to split the value list.
        Delimiter = ":" 'One Parameter reply delimited with ":" e.g.    @1008A,r:1234
        ' Checked once, so a panel opened or closed during this call is not seen. Every panel
        ' update below is guarded by this flag, which keeps GetInstance from being reached when
        ' panelInstance was Nothing.
        PanelClosed = (FlowAlarmPanel.panelInstance Is Nothing)

        ' A first argument that matches no Case skips every branch and returns False. In all
        ' branches except "c", a wrong NumOfArg also falls through silently to False with no
        ' console message.
        Select Case myCommandInfo.Arguments(0) 'myCommandInfo 'Where 0 is arguement
            Case "s" 'Setup flow value
                ' Only a setup command with exactly one argument is parsed; otherwise the reply is
                ' ignored.
                If myCommandInfo.NumOfArg = 1 Then
                    ExpectedNum = 5
                    ' InStr is 1-based and returns 0 when the delimiter is absent. For
                    ' "AS:E,80,20,5,1", CommaInd is 3, Field is "AS" and Rest becomes
                    ' "E,80,20,5,1".
                    CommaInd = InStr(Reply, Delimiter)
                    If CommaInd > 0 Then
                        Field = Left$(Reply, CommaInd - 1)
                        If Field = "AS" Then
                            'Get Setup values 'Response: "AS:ALMD,HFA,LFA,DELA,ALML"
                            Rest = Mid(Reply, CommaInd + 1)
                            Delimiter = ","
                            CommaInd = InStr(Rest, Delimiter) ' (comma)
                            If CommaInd > 0 Then
                                Field = Left$(Rest, CommaInd - 1)
                                ' The mode is kept as raw text. Only "E" counts as enabled for the
                                ' panel here, so any other value shows the disabled "D" state.
                                allGiDevices(MainForm.CurDevInd).FlowAlarmMode = Field
                                If Not PanelClosed Then
                                    If Field = "E" Then
                                        FlowAlarmPanel.GetInstance.RadioButton1.Checked = True
                                        ' Shows the last reading stored by the "r" branch for this
                                        ' device, not anything from this reply.
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Text = allPiDevices(MainForm.CurDevInd).FlowAlarmReading
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Enabled = True
                                    Else
                                        FlowAlarmPanel.GetInstance.RadioButton1.Checked = False
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Text = "D"
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Enabled = False
                                    End If

                                End If
                                Rest = Mid(Rest, CommaInd + 1)
                                FieldCount = FieldCount + 1
                                CommaInd = InStr(Rest, Delimiter)
                                If CommaInd > 0 Then
                                    Field = Left$(Rest, CommaInd - 1)
                                    ' Val reads the leading number and gives 0 for non-numeric
                                    ' text, so "80" stores 80 and "x" stores 0.
                                    allGiDevices(MainForm.CurDevInd).HighFlowAlarmLimit = Val(Field)
                                    If Not PanelClosed Then
                                        FlowAlarmPanel.GetInstance.txtAlarmHFL.Text = allGiDevices(MainForm.CurDevInd).HighFlowAlarmLimit
                                        ' Both limit unit labels are set to the same fixed text
                                        ' whenever the high limit is parsed.
                                        FlowAlarmPanel.GetInstance.lblHFU.Text = "%FS"
                                        FlowAlarmPanel.GetInstance.lblLFU.Text = "%FS"
                                    End If
                                    Rest = Mid(Rest, CommaInd + 1)
                                    FieldCount = FieldCount + 1
                                    CommaInd = InStr(Rest, Delimiter)
                                    If CommaInd > 0 Then
                                        Field = Left$(Rest, CommaInd - 1)
                                        allGiDevices(MainForm.CurDevInd).LowFlowAlarmLimit = Val(Field)
                                        If Not PanelClosed Then
                                            FlowAlarmPanel.GetInstance.txtAlarmLFL.Text = allGiDevices(MainForm.CurDevInd).LowFlowAlarmLimit
                                        End If
                                        Rest = Mid(Rest, CommaInd + 1)
                                        FieldCount = FieldCount + 1
                                        ' For "AS:E,80,20,5,1", Rest is now "5,1". The delay ends
                                        ' at this comma, and whatever follows is the latch field.
                                        CommaInd = InStr(Rest, Delimiter)
                                        If CommaInd > 0 Then
                                            If Len(Rest) > 0 Then
                                                Field = Left$(Rest, CommaInd - 1)
                                                ' The delay is stored as text, while the panel's
                                                ' NumericUpDown gets its numeric value. A number
                                                ' outside that control's Minimum to Maximum range
                                                ' makes the assignment throw.
                                                allGiDevices(MainForm.CurDevInd).FlowAlarmDelay = Field
                                                If Not PanelClosed Then
                                                    FlowAlarmPanel.GetInstance.NumericUpDown1.Value = Val(Field)
                                                End If
                                                FieldCount = FieldCount + 1
                                                Rest = Mid(Rest, CommaInd + 1)
                                                ' The latch is the last field and has no trailing
                                                ' comma, so all of the remaining text is used. A
                                                ' reply ending in a comma, such as "AS:E,80,20,5,",
                                                ' stops here with FieldCount at 4.
                                                If Len(Rest) > 0 Then
                                                    Field = Rest
                                                    ' The latch flag is stored whether or not the
                                                    ' panel is open.
                                                    allGiDevices(MainForm.CurDevInd).FlowAlarmLatch = (Val(Field) = 1)
                                                    If Not PanelClosed Then FlowAlarmPanel.GetInstance.CheckBox3.Checked = allGiDevices(MainForm.CurDevInd).FlowAlarmLatch
                                                    FieldCount = FieldCount + 1
                                                Else
                                                    Console.WriteLine("Argument#6 is missing")
                                                    Return ReturnValue
                                                End If
                                            Else
                                                Console.WriteLine("Argument#5 is missing")
                                                Return ReturnValue
                                            End If
                                        Else
                                            Console.WriteLine("Argument#4 is missing")
                                            Return ReturnValue
                                        End If
                                    Else
                                        Console.WriteLine("Argument#3 is missing")
                                        Return ReturnValue
                                    End If

                                Else
                                    Console.WriteLine("Argument#2 is missing")
                                    Return ReturnValue
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ReturnValue
                            End If
                        Else
                            Console.WriteLine("Command is not: A,s")
                            Return ReturnValue
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ReturnValue
                    End If
                    ' FieldCount is incremented once per parsed comma-terminated field, and ReturnValue
                    ' becomes True only when it equals ExpectedNum.
                    If FieldCount = ExpectedNum Then ReturnValue = True

                End If

            Case "l" 'Latch mode enable/Disable
                ' The latch reply needs two command arguments, and its single value comes straight
                ' after the "AL:" header.
                If myCommandInfo.NumOfArg = 2 Then
                    ExpectedNum = 1
                    CommaInd = InStr(Reply, Delimiter)
                    If CommaInd > 0 Then
                        Field = Left$(Reply, CommaInd - 1)
                        If Field = "AL" Then
                            Rest = Mid(Reply, CommaInd + 1)
                            If Len(Rest) > 0 Then
                                ' Only a value that reads as exactly 1 sets the latch. "AL:0",
                                ' "AL:2" or "AL:x" all clear it, and no panel control is touched.
                                If Val(Rest) = 1 Then
                                    allGiDevices(MainForm.CurDevInd).FlowAlarmLatch = True
                                Else
                                    allGiDevices(MainForm.CurDevInd).FlowAlarmLatch = False
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ReturnValue
                            End If
                        Else
                            Console.WriteLine("Command is not: A,L")
                            Return ReturnValue
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ReturnValue
                    End If
                End If

            Case "a" 'Audible enable/Disable
                If myCommandInfo.NumOfArg = 2 Then
                    ExpectedNum = 1
                    ' Same header-then-value check as the latch branch, but with the "AA" header.
                    CommaInd = InStr(Reply, Delimiter)
                    If CommaInd > 0 Then
                        Field = Left$(Reply, CommaInd - 1)
                        If Field = "AA" Then
                            Rest = Mid(Reply, CommaInd + 1)
                            If Len(Rest) > 0 Then
                                ' The value is stored in FlowAlarmAudible whenever it is not
                                ' negative. Non-numeric text gives Val 0 and is stored as is,
                                ' while a negative value is ignored without a log message.
                                If Val(Rest) >= 0 Then
                                    allGiDevices(MainForm.CurDevInd).FlowAlarmAudible = Rest
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ReturnValue
                            End If
                        Else
                            Console.WriteLine("Command is not: A,A")
                            Return ReturnValue
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ReturnValue
                    End If
                End If

            Case "E", "D"  'Enable/Disable flow alarms
                ' Both the enable and disable commands share this branch. The reply "A:D" means
                ' disabled, and any other non-empty value after "A:" is treated as enabled.
                If myCommandInfo.NumOfArg = 1 Then
                    ExpectedNum = 1
                    CommaInd = InStr(Reply, Delimiter)
                    If CommaInd > 0 Then
                        Field = Left$(Reply, CommaInd - 1)
                        If Field = "A" Then
                            Rest = Mid(Reply, CommaInd + 1)
                            If Len(Rest) > 0 Then
                                ' Only the status label changes on the panel; its background goes
                                ' back to WhiteSmoke in both cases, clearing a yellow alarm colour
                                ' set by the "r" branch.
                                If Not PanelClosed Then
                                    If Rest = "D" Then
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Text = "D"
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.BackColor = Color.WhiteSmoke
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Enabled = False

                                    Else
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Text = allPiDevices(MainForm.CurDevInd).FlowAlarmReading
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Enabled = True
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.BackColor = Color.WhiteSmoke
                                    End If
                                End If
                                ' During the all-device update, the mode goes to the device and
                                ' grid row named by MainForm.AllPI_Alm_Index and
                                ' AllPI_Alm_RowIndex. It is stored only while AllPI_Alm_Request is
                                ' set, and the request is cleared after one reply. While that
                                ' update runs with no pending request, the mode is not stored at
                                ' all.
                                If MainForm.RunAllPIupdateActive Then
                                    If MainForm.AllPI_Alm_Request Then
                                        allGiDevices(MainForm.AllPI_Alm_Index).FlowAlarmMode = Rest
                                        If Rest = "D" Then
                                            ' The row's AlmOnOff control turns red with "D" for
                                            ' disabled, or green-yellow with "E" for any other
                                            ' value.
                                            MainForm.AlmOnOff(MainForm.AllPI_Alm_RowIndex).BackColor = Color.Red
                                            MainForm.AlmOnOff(MainForm.AllPI_Alm_RowIndex).Text = "D"
                                        Else
                                            MainForm.AlmOnOff(MainForm.AllPI_Alm_RowIndex).BackColor = Color.GreenYellow
                                            MainForm.AlmOnOff(MainForm.AllPI_Alm_RowIndex).Text = "E"
                                        End If
                                        MainForm.AllPI_Alm_Request = False
                                    End If
                                Else

                                    allGiDevices(MainForm.CurDevInd).FlowAlarmMode = Rest
                                End If
                                ' Independently of the block above, the single-device update
                                ' refreshes the first AlmOnOff control, unless a sync of the
                                ' current device is running.
                                If MainForm.RunPIupdateActive Then
                                    If MainForm.SyncCurrentActive = False Then
                                        If Rest = "D" Then
                                            MainForm.AlmOnOff(0).BackColor = Color.Red
                                            MainForm.AlmOnOff(0).Text = "D"
                                        Else
                                            MainForm.AlmOnOff(0).BackColor = Color.GreenYellow
                                            MainForm.AlmOnOff(0).Text = "E"
                                        End If
                                    End If
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ReturnValue
                            End If

                        Else
                            Console.WriteLine("Command is not: A,A")
                            Return ReturnValue
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ReturnValue

                    End If
                End If

            Case "c" 'Setup flow alarm conditions
                ' Conditions replies need three command arguments. This is the only branch that
                ' logs a wrong argument count.
                If myCommandInfo.NumOfArg = 3 Then
                    ExpectedNum = 2
                    CommaInd = InStr(Reply, Delimiter)
                    If CommaInd > 0 Then
                        Field = Left$(Reply, CommaInd - 1)
                        If Field = "AC" Then
                            Rest = Mid(Reply, CommaInd + 1)
                            Delimiter = ","
                            ' For "AC:80,20", the high limit is 80 and the remaining "20" is the
                            ' low limit, giving FieldCount 2, which equals ExpectedNum. With
                            ' "AC:80," the low limit is empty, so parsing stops after the high
                            ' limit has already been stored.
                            CommaInd = InStr(Rest, Delimiter)
                            If CommaInd > 0 Then

                                Field = Left$(Rest, CommaInd - 1)
                                allGiDevices(MainForm.CurDevInd).HighFlowAlarmLimit = Val(Field)
                                ' Everything after the first comma is taken as the low limit, so
                                ' an extra field like "20,5" still stores 20, because Val stops at
                                ' the comma.
                                Field = Mid(Rest, CommaInd + 1)
                                FieldCount = FieldCount + 1
                                If Len(Field) > 0 Then

                                    allGiDevices(MainForm.CurDevInd).LowFlowAlarmLimit = Val(Field)
                                    FieldCount = FieldCount + 1
                                Else
                                    Console.WriteLine("Argument#2 is missing")
                                    Return ReturnValue
                                End If

                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ReturnValue
                            End If

                        Else
                            Console.WriteLine("Command is not: A,C")
                            Return ReturnValue
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ReturnValue
                    End If
                    ' Reached only when both limits were parsed, so in practice this sets True
                    ' whenever no early return happened.
                    If FieldCount = ExpectedNum Then ReturnValue = True
                Else
                    Console.WriteLine("Wrong number of arguments")
                    Return ReturnValue
                End If

            Case "r"  'Flow Alarm Reading
                If myCommandInfo.NumOfArg = 1 Then
                    ExpectedNum = 1
                    CommaInd = InStr(Reply, Delimiter)
                    If CommaInd > 0 Then
                        Field = Left$(Reply, CommaInd - 1)
                        If Field = "AR" Then
                            Rest = Mid(Reply, CommaInd + 1)
                            If Len(Rest) > 0 Then
                                ' The reading is stored as received, even while alarms are
                                ' disabled, so the "s" and "E" branches can show it later.
                                allPiDevices(MainForm.CurDevInd).FlowAlarmReading = Rest
                                If Not PanelClosed Then
                                    ' The disabled mode stored by the "s" or "E"/"D" branches
                                    ' takes precedence over the reading on the panel. Otherwise
                                    ' the reading is shown, with a yellow background for any value
                                    ' other than "N" and WhiteSmoke for "N".
                                    If allGiDevices(MainForm.CurDevInd).FlowAlarmMode = "D" Then
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Text = "D"
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.BackColor = Color.WhiteSmoke
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Enabled = False
                                    Else
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Enabled = True
                                        FlowAlarmPanel.GetInstance.lblAlarmStatus.Text = Rest
                                        If Rest <> "N" Then
                                            FlowAlarmPanel.GetInstance.lblAlarmStatus.BackColor = Color.Yellow
                                        Else
                                            FlowAlarmPanel.GetInstance.lblAlarmStatus.BackColor = Color.WhiteSmoke
                                        End If
                                    End If
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ReturnValue
                            End If
                        Else
                            Console.WriteLine("Command is not: A,A")
                            Return ReturnValue
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ReturnValue
                    End If
                End If

        End Select

        ' Only the "s" and "c" branches can set ReturnValue, so every other command returns False
        ' here even after its values were stored.
        Return ReturnValue
    End Function

End Class
