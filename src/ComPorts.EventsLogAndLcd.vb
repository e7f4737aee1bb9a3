' Parses text replies to the pending SL or L command, choosing the subcommand from the first
' argument in myCommandInfo, and stores each parsed field in the current device record
' allGiDevices(MainForm.CurDevInd). It also copies the fields to SEL_Panel, SEM_Panel, LCD_Panel
' and the EL_FromEE event log when those are open or active. myCommandInfo must describe the
' command that produced Reply, because both the field layout and whether any controls are updated
' depend on its arguments. Each function counts the fields it parses in i and returns True only
' when that count equals the number expected for the subcommand. A missing delimiter, prefix or
' field writes a console message and jumps to the exit label, which returns False.
Imports System.IO.Ports

Partial Public Class ComPorts

#Region "Declarations"
#End Region

#Region "Methods Section"


#Region "Process L and SL Messages"
    ''' <summary>
    ''' Handles the s, m, r and l subcommands. Example for s: Reply "SLS:3,12" has its ':' at
    ''' position 4, so the prefix is "SLS" and the payload is "3,12". The text before the comma,
    ''' "3", becomes SEL_CI and sets NumericUpDown2 to 2. The rest, "12", becomes SEL_RC, so i
    ''' reaches 2 and matches the expected count of 2.
    ''' </summary>
    Friend Function Process_SL_Message(ByVal Reply As String) As Boolean
        Dim ResultOK As Boolean = False
        Dim i As Integer
        Dim Temp_Str As String
        Dim delimpos, intMask As Integer
        Dim SEL_PanelClosed, SEM_PanelClosed As Boolean
        Dim delimit As String = ":"
        Dim payload As String
        Dim ExpectedNumOfMsgParts As Integer

        ' Each flag is True when no panel instance exists. The "Not SEL_PanelClosed" and "Not
        ' SEM_PanelClosed" guards below therefore run the panel writes only while a panel is open.
        SEL_PanelClosed = (SEL_Panel.panelInstance Is Nothing)
        SEM_PanelClosed = (SEM_Panel.panelInstance Is Nothing)


        ' Only s, m, r and l are parsed. Any other first argument skips the Select, leaving both i
        ' and ExpectedNumOfMsgParts at 0, so the comparison after the Select returns True.
        Select Case myCommandInfo.Arguments(0)
            Case "s"
                ExpectedNumOfMsgParts = 2
                delimpos = InStr(Reply, delimit)
                If delimpos > 0 Then        'deliminating symbol exists in Reply
                    ' InStr is 1-based, so Left(Reply, delimpos - 1) is the prefix without the
                    ' ':', and Mid(Reply, delimpos + 1) is everything after it.
                    Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                    If Temp_Str = "SLS" Then
                        payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)
                        delimit = ","
                        delimpos = InStr(payload, delimit)
                        If delimpos > 0 Then
                            Temp_Str = Microsoft.VisualBasic.Left(payload, delimpos - 1)

                            allGiDevices(MainForm.CurDevInd).SEL_CI = Temp_Str
                            ' The control shows the reply value minus one, so "3" becomes 2. Val
                            ' gives 0 for non-numeric text, which produces -1 here. Setting a
                            ' NumericUpDown outside its Minimum and Maximum throws.
                            EL_FromEE.NumericUpDown2.Value = CInt(Val(Temp_Str)) - 1
                            If Not SEL_PanelClosed Then
                                SEL_Panel.GetInstance.lblSEL_CI.Text = Temp_Str
                                Dim intval As Integer
                                intval = Val(Temp_Str)
                                ' Unlike NumericUpDown2 above, the panel control is not
                                ' decremented when the value is 0 or negative, so "0" stays 0
                                ' instead of becoming -1.
                                If intval > 0 Then
                                    SEL_Panel.GetInstance.NumericUpDown1.Value = CInt(Val(Temp_Str)) - 1
                                Else
                                    SEL_Panel.GetInstance.NumericUpDown1.Value = CInt(Val(Temp_Str))
                                End If

                            End If
                            i += 1
                            ' Field 2 is everything after the first comma. Any further commas stay
                            ' in it, so "3,12,7" stores "12,7" as SEL_RC.
                            Temp_Str = Mid(payload, delimpos + 1)

                            If Len(Temp_Str) > 0 Then
                                allGiDevices(MainForm.CurDevInd).SEL_RC = Temp_Str
                                If Not SEL_PanelClosed Then SEL_Panel.GetInstance.lblSEL_RC.Text = Temp_Str
                                i += 1
                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                GoTo exit_SL_Msges
                            End If
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            GoTo exit_SL_Msges
                        End If
                    Else
                        Console.WriteLine("Command is not: SL,S")
                        GoTo exit_SL_Msges
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    GoTo exit_SL_Msges
                End If
            Case "m"
                ExpectedNumOfMsgParts = 1
                ' With one argument, the mask reply is decoded into the SEM panel checkboxes. With
                ' any other argument count, the branch below only validates and parses the reply.
                If myCommandInfo.NumOfArg = 1 Then
                    delimpos = InStr(Reply, delimit)
                    If delimpos > 0 Then        'deliminating symbol exists in Reply
                        Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                        If Temp_Str = "SLM" Then
                            payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)
                            If Len(payload) > 0 Then

                                ' Adding "&H" makes CInt read the payload as hexadecimal. "00A5"
                                ' becomes 165, which is bits 0, 2, 5 and 7. A payload that is not
                                ' valid hex makes CInt throw instead of returning False.
                                Temp_Str = "&H" & payload
                                intMask = CInt(Temp_Str)

                                If Not SEM_PanelClosed Then
                                    Dim m As Byte
                                    ' Bit m drives chkMask(m) for bits 0 to 15. Every box is
                                    ' written, so boxes whose bit is clear are unchecked rather
                                    ' than left in their earlier state. Bits above 15 are ignored.
                                    For m = 0 To 15
                                        Dim bitmaskVal As Integer = 1 << m
                                        Dim andval As Integer = bitmaskVal And intMask
                                        If andval > 0 Then
                                            SEM_Panel.GetInstance.chkMask(m).Checked = True
                                        Else
                                            SEM_Panel.GetInstance.chkMask(m).Checked = False
                                        End If
                                    Next

                                End If
                                i += 1
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                GoTo exit_SL_Msges
                            End If
                        Else
                            Console.WriteLine("Command is not: SL,M")
                            GoTo exit_SL_Msges
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        GoTo exit_SL_Msges
                    End If
                Else
                    ' The reply is checked for the "SLM" prefix and a non-empty payload, and the
                    ' payload is parsed as hex. No device field or panel control is changed, but
                    ' the field still counts toward success.
                    delimpos = InStr(Reply, delimit)
                    If delimpos > 0 Then        'deliminating symbol exists in Reply
                        Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                        If Temp_Str = "SLM" Then
                            payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)
                            If Len(payload) > 0 Then

                                Temp_Str = "&H" & payload
                                intMask = CInt(Temp_Str)
                                If Not SEL_PanelClosed Then
                                    Dim m As Byte
                                    For m = 0 To 15
                                        Dim bitmaskVal As Integer = 1 << m
                                        Dim andval As Integer = bitmaskVal And intMask
                                    Next
                                End If
                                i += 1
                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                GoTo exit_SL_Msges
                            End If
                        Else
                            Console.WriteLine("Command is not: SL,M")
                            GoTo exit_SL_Msges
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        GoTo exit_SL_Msges
                    End If

                End If


            Case "r"
                ' A record reply normally has three space-separated parts: a date, a time, and a
                ' third part whose code follows its second ':'. Parsing runs only when the command
                ' has exactly two arguments; otherwise i stays 0 and the result is False.
                ExpectedNumOfMsgParts = 3
                If myCommandInfo.NumOfArg = 2 Then
                    Dim EIndex As Integer
                    ' The record slot index comes from the second command argument. It indexes
                    ' EL_FromEE.allELRecords directly, so it must lie within that array's bounds.
                    EIndex = Val(myCommandInfo.Arguments(1))

                    delimit = "EMPTY"
                    ' "EMPTY" anywhere in the reply marks an unused slot. The device fields and
                    ' panel labels are cleared, but i is not incremented, so this path returns
                    ' False even though the reply was handled.
                    delimpos = InStr(Reply, delimit)
                    If delimpos > 0 Then
                        allGiDevices(MainForm.CurDevInd).SEL_Date = ""
                        allGiDevices(MainForm.CurDevInd).SEL_Time = ""
                        allGiDevices(MainForm.CurDevInd).SEL_Code = ""
                        If Not SEL_PanelClosed Then
                            SEL_Panel.GetInstance.lblDate.Text = ""
                            SEL_Panel.GetInstance.lblTime.Text = ""
                            SEL_Panel.GetInstance.lblEventCode.Text = ""
                            SEL_Panel.GetInstance.lblEventDesc.Text = "EMPTY"

                        End If
                        If EL_FromEE.EL_Active Then
                            ' Empty slots are written to the log only when the log is active and
                            ' EL_FromEE.RadioButton1 is unchecked. Non-empty records are logged
                            ' whenever the log is active, whatever that radio button shows.
                            If Not EL_FromEE.RadioButton1.Checked Then
                                EL_FromEE.allELRecords(EIndex).EventIndex = EIndex.ToString
                                EL_FromEE.allELRecords(EIndex).EL_Date = ""
                                EL_FromEE.allELRecords(EIndex).EL_Time = ""
                                EL_FromEE.allELRecords(EIndex).EventCode = ""

                                EL_FromEE.allELRecords(EIndex).EventDescription = "EMPTY"

                                ' A log line has five tab-separated fields, ending in CRLF: index,
                                ' date, time, code and description. For an empty slot, only the
                                ' index and "EMPTY" have text.
                                payload = EL_FromEE.allELRecords(EIndex).EventIndex & vbTab & EL_FromEE.allELRecords(EIndex).EL_Date & vbTab & EL_FromEE.allELRecords(EIndex).EL_Time & vbTab & EL_FromEE.allELRecords(EIndex).EventCode & vbTab & EL_FromEE.allELRecords(EIndex).EventDescription & vbCrLf

                                EL_FromEE.TextBox1.AppendText(payload)
                                EL_FromEE.TextBox1.ScrollToCaret()
                            End If
                        End If
                    Else
                        ' The index is stored on the record before parsing. If parsing stops
                        ' early, that slot keeps the new index with whatever date, time and code
                        ' it held before.
                        EL_FromEE.allELRecords(EIndex).EventIndex = EIndex.ToString
                        delimit = " "
                        ' Example trace: "D1 T1 A:B:25" splits at the first space into the date
                        ' "D1". The remainder "T1 A:B:25" splits at its next space into the time
                        ' "T1". The third part is "A:B:25".
                        delimpos = InStr(Reply, delimit)
                        If delimpos > 0 Then
                            Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                            allGiDevices(MainForm.CurDevInd).SEL_Date = Temp_Str
                            EL_FromEE.allELRecords(EIndex).EL_Date = Temp_Str
                            If Not SEL_PanelClosed Then
                                SEL_Panel.GetInstance.lblDate.Text = Temp_Str
                            End If
                            i += 1
                            payload = Mid(Reply, delimpos + 1)

                            ' Only the first space in the remainder is used, so the third part
                            ' keeps any later spaces.
                            delimpos = InStr(payload, delimit)
                            If delimpos > 0 Then
                                Temp_Str = Microsoft.VisualBasic.Left(payload, delimpos - 1)
                                allGiDevices(MainForm.CurDevInd).SEL_Time = Temp_Str
                                EL_FromEE.allELRecords(EIndex).EL_Time = Temp_Str
                                If Not SEL_PanelClosed Then
                                    SEL_Panel.GetInstance.lblTime.Text = Temp_Str
                                End If
                                i += 1

                                Temp_Str = Mid(payload, delimpos + 1)


                                If Len(Temp_Str) > 0 Then
                                    ' The code is whatever follows the second ':' in the third
                                    ' part. For "A:B:25", the first cut gives "B:25" and the
                                    ' second cut gives "25".
                                    delimit = ":"

                                    delimpos = InStr(Temp_Str, delimit)

                                    ' If the third part has no ':', this block is skipped without
                                    ' any console message. i stays at 2 and the function returns
                                    ' False.
                                    If delimpos > 0 Then
                                        payload = Mid(Temp_Str, delimpos + 1)
                                        delimpos = InStr(payload, delimit)
                                        If delimpos > 0 Then
                                            Temp_Str = Mid(payload, delimpos + 1)

                                            ' A third part ending in its second ':' leaves the
                                            ' code empty. Nothing is stored, i stays at 2, and the
                                            ' result is False.
                                            If Len(Temp_Str) > 0 Then
                                                allGiDevices(MainForm.CurDevInd).SEL_Code = Temp_Str
                                                EL_FromEE.allELRecords(EIndex).EventCode = Temp_Str
                                                ' The description is looked up from the numeric
                                                ' value of the code, so "25" and "025" give the same
                                                ' text. A non-numeric code looks up 0.
                                                EL_FromEE.allELRecords(EIndex).EventDescription = EventCodeDesc(Val(Temp_Str))
                                                If Not SEL_PanelClosed Then
                                                    SEL_Panel.GetInstance.lblEventCode.Text = Temp_Str
                                                    SEL_Panel.GetInstance.lblEventDesc.Text = EventCodeDesc(Val(Temp_Str))
                                                End If
                                                If EL_FromEE.EL_Active Then
                                                    payload = EL_FromEE.allELRecords(EIndex).EventIndex & vbTab & EL_FromEE.allELRecords(EIndex).EL_Date & vbTab & EL_FromEE.allELRecords(EIndex).EL_Time & vbTab & EL_FromEE.allELRecords(EIndex).EventCode & vbTab & EL_FromEE.allELRecords(EIndex).EventDescription & vbCrLf

                                                    EL_FromEE.TextBox1.AppendText(payload)
                                                    EL_FromEE.TextBox1.ScrollToCaret()
                                                End If
                                                ' This is the third counted field; reaching it makes
                                                ' i equal 3, so a complete record returns True.
                                                i += 1
                                            End If
                                        Else
                                            Console.WriteLine("Data Field #3 is missing")
                                            GoTo exit_SL_Msges
                                        End If
                                    End If

                                Else
                                    Console.WriteLine("Data Field #2 is missing")
                                    GoTo exit_SL_Msges
                                End If

                            Else
                                Console.WriteLine("Data Field #1 is missing")
                                GoTo exit_SL_Msges
                            End If

                        Else
                            ' This path is reached when the record reply contains no space, which
                            ' is the first delimiter used for records.
                            Console.WriteLine("Delimiter ':' is missing")
                            GoTo exit_SL_Msges
                        End If

                    End If


                End If

            Case "l"
                ' The loop-mode reply "SLL:E" or "SLL:D" is accepted; any other non-empty payload
                ' is rejected as out of range.
                ExpectedNumOfMsgParts = 1
                delimpos = InStr(Reply, delimit)
                If delimpos > 0 Then        'deliminating symbol exists in Reply
                    Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                    If Temp_Str = "SLL" Then
                        payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)

                        If Len(payload) > 0 Then
                            If payload = "E" Or payload = "D" Then
                                ' SEL_LM is stored whatever the argument count. Only a
                                ' single-argument command also moves the panel's radio buttons,
                                ' with "E" selecting RadioButton1 and "D" selecting RadioButton2.
                                allGiDevices(MainForm.CurDevInd).SEL_LM = payload
                                If myCommandInfo.NumOfArg = 1 Then
                                    If Not SEL_PanelClosed Then
                                        If payload = "E" Then
                                            SEL_Panel.GetInstance.RadioButton1.Checked = True
                                            SEL_Panel.GetInstance.RadioButton2.Checked = False
                                        Else
                                            SEL_Panel.GetInstance.RadioButton1.Checked = False
                                            SEL_Panel.GetInstance.RadioButton2.Checked = True
                                        End If

                                    End If
                                End If
                                i += 1
                            Else
                                Console.WriteLine("Value of Loop Mode is out of range.")
                                GoTo exit_SL_Msges
                            End If
                        Else
                            Console.WriteLine("Argument#1 is missing")
                            GoTo exit_SL_Msges
                        End If

                    Else
                        Console.WriteLine("Command is not: SL,L")
                        GoTo exit_SL_Msges
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    GoTo exit_SL_Msges
                End If

        End Select
        ' Success requires every expected field to have been counted. Paths that end without a
        ' GoTo but skipped a field, such as empty record slots or a record without a code, fall
        ' through with i below the target.
        If i = ExpectedNumOfMsgParts Then ResultOK = True
' Every error path jumps here past the count check, so ResultOK is still False when it is
' returned.
exit_SL_Msges:
        Return ResultOK
    End Function

    ''' <summary>
    ''' Handles the m, t, c, b and s subcommands, each expecting one field after a prefix ("LM",
    ''' "LT", "LC", "LB", "LS") and a ':'. The raw payload text is always stored in the device
    ''' record. The LCD panel is updated only when it is open and, for every subcommand, only when
    ''' the command has a single argument.
    ''' </summary>
    Friend Function Process_L_Message(ByVal Reply As String) As Boolean
        Dim ResultOK As Boolean = False
        Dim i, j As Integer
        Dim Temp_Str As String
        Dim delimpos, intMask As Integer
        Dim PanelClosed As Boolean
        Dim delimit As String = ":"
        Dim payload As String
        Dim ExpectedNumOfMsgParts As Integer

        PanelClosed = (LCD_Panel.panelInstance Is Nothing)
        ' A first argument outside m, t, c, b and s parses nothing and leaves both counters at 0,
        ' so the function returns True.
        Select Case myCommandInfo.Arguments(0)
            Case "m"
                ExpectedNumOfMsgParts = 1
                delimpos = InStr(Reply, delimit)
                If delimpos > 0 Then        'deliminating symbol exists in Reply
                    Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                    If Temp_Str = "LM" Then
                        payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)
                        If Len(payload) > 0 Then
                            allGiDevices(MainForm.CurDevInd).LCD_SM = payload
                            If myCommandInfo.NumOfArg = 1 Then
                                If Not PanelClosed Then
                                    ' Only a payload of exactly "S" selects item 0; any other
                                    ' non-empty payload selects item 1.
                                    If payload = "S" Then
                                        LCD_Panel.GetInstance.ComboBox1.SelectedIndex = 0
                                    Else
                                        LCD_Panel.GetInstance.ComboBox1.SelectedIndex = 1
                                    End If

                                End If
                            End If
                            i += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            GoTo exit_SL_Msges
                        End If
                    Else
                        Console.WriteLine("Command is not: L,M")
                        GoTo exit_SL_Msges
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    GoTo exit_SL_Msges
                End If
            Case "t"
                ExpectedNumOfMsgParts = 1
                delimpos = InStr(Reply, delimit)
                If delimpos > 0 Then        'deliminating symbol exists in Reply
                    Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                    If Temp_Str = "LT" Then

                        payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)
                        If Len(payload) > 0 Then
                            allGiDevices(MainForm.CurDevInd).LCD_ScreenTime = payload

                            If myCommandInfo.NumOfArg = 1 Then

                                If Not PanelClosed Then
                                    ' Val yields 0 for non-numeric text. The resulting value must
                                    ' fall within the NumericUpDown's range, or setting it throws.
                                    LCD_Panel.GetInstance.NumericUpDown1.Value = CInt(Val(payload))
                                End If
                            End If
                            i += 1
                        Else
                            Console.WriteLine("Data Field #1is missing")
                            GoTo exit_SL_Msges
                        End If

                    Else
                        Console.WriteLine("Command is not: L,T")
                        GoTo exit_SL_Msges
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    GoTo exit_SL_Msges
                End If
            Case "c"
                ExpectedNumOfMsgParts = 1
                delimpos = InStr(Reply, delimit)
                If delimpos > 0 Then        'deliminating symbol exists in Reply
                    Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                    If Temp_Str = "LC" Then

                        payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)
                        If Len(payload) > 0 Then
                            allGiDevices(MainForm.CurDevInd).LCD_Contrast = payload

                            If myCommandInfo.NumOfArg = 1 Then

                                If Not PanelClosed Then
                                    ' The contrast is kept as text in the device record and
                                    ' converted with Val only for the control, so "12x" shows 12
                                    ' while the record keeps "12x".
                                    LCD_Panel.GetInstance.NumLCDContrast.Value = CInt(Val(payload))
                                End If
                            End If
                            i += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            GoTo exit_SL_Msges
                        End If

                    Else
                        Console.WriteLine("Command is not: L,C")
                        GoTo exit_SL_Msges
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    GoTo exit_SL_Msges
                End If
            Case "b"
                ExpectedNumOfMsgParts = 1
                delimpos = InStr(Reply, delimit)
                If delimpos > 0 Then        'deliminating symbol exists in Reply
                    Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                    If Temp_Str = "LB" Then

                        payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)
                        If Len(payload) > 0 Then
                            allGiDevices(MainForm.CurDevInd).LCD_BackLight = payload

                            If myCommandInfo.NumOfArg = 1 Then

                                If Not PanelClosed Then
                                    ' As with contrast and screen time, the stored backlight
                                    ' string is unchanged and only the control receives the
                                    ' numeric value.
                                    LCD_Panel.GetInstance.NumLCD_BL.Value = CInt(Val(payload))
                                End If
                            End If
                            i += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            GoTo exit_SL_Msges
                        End If

                    Else
                        Console.WriteLine("Command is not: L,B")
                        GoTo exit_SL_Msges
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    GoTo exit_SL_Msges
                End If
            Case "s"
                ExpectedNumOfMsgParts = 1
                delimpos = InStr(Reply, delimit)
                If delimpos > 0 Then        'deliminating symbol exists in Reply
                    Temp_Str = Microsoft.VisualBasic.Left(Reply, delimpos - 1)
                    If Temp_Str = "LS" Then
                        payload = Microsoft.VisualBasic.Mid(Reply, delimpos + 1)
                        If Len(payload) > 0 Then
                            ' The mask is stored as the raw hex string. It is decoded only when
                            ' the panel is open and the command has one argument, so an invalid
                            ' hex payload throws only in that case.
                            allGiDevices(MainForm.CurDevInd).LCD_Mask = payload

                            If Not PanelClosed Then
                                Temp_Str = "&H" & payload
                                If myCommandInfo.NumOfArg = 1 Then
                                    intMask = CInt(Temp_Str)
                                    ' Only bits 0 to 3 drive chkMask(0) to chkMask(3). "9" becomes
                                    ' 9, which checks boxes 0 and 3 and clears 1 and 2. Higher
                                    ' bits are ignored.
                                    For j = 0 To 3
                                        Dim bitmaskVal As Integer = 1 << j
                                        Dim andval As Integer = bitmaskVal And intMask
                                        If andval > 0 Then
                                            LCD_Panel.GetInstance.chkMask(j).Checked = True
                                        Else
                                            LCD_Panel.GetInstance.chkMask(j).Checked = False
                                        End If
                                    Next
                                End If
                            End If

                            i += 1
                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            GoTo exit_SL_Msges
                        End If
                    Else
                        Console.WriteLine("Command is not: L,S")
                        GoTo exit_SL_Msges
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    GoTo exit_SL_Msges
                End If
        End Select

        ' Each L subcommand expects exactly one field, so any path that reaches this line after
        ' counting its field returns True.
        If i = ExpectedNumOfMsgParts Then ResultOK = True
' This label shares its name with the one in Process_SL_Message. Labels are local to their
' procedure, so each GoTo here lands at this function's own return.
exit_SL_Msges:

        Return ResultOK
    End Function

#End Region


#End Region

End Class
