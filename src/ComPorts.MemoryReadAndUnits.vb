' Interprets MR, FC and U replies from a connected device. Values are stored on the current
' allGiDevices entry and mirrored into whichever forms and panels are open. Process_MR_Message
' depends on myCommandInfo.Arguments(0) still holding the requested address, so it must run on the
' reply to the command that myCommandInfo currently describes. It routes each reply by mode: an
' active EE export captures replies raw, an active calibration EE load fills the frequency and PFS
' tables, and otherwise the address selects a device field. The FC and U handlers share one
' parsing pattern: split at the first colon, check the prefix, then store the remainder.
Option Explicit On

Imports System
Imports System.IO.Ports
Imports System.Convert
Imports System.Net.Mail
Imports System.Math
Imports System.Reflection


Partial Public Class ComPorts

#Region "Process RDM related commands "
    '
    Friend Function Process_MR_Message(Reply As String) As Boolean
        'Process MR return message 
        Dim i, iTemp, iTempMask, temp, temp2, AddrIndex As Integer
        Dim CheckFreqVal, CheckPFSZero, CheckCFZero, CheckLCDZero, CheckFDirZero, CheckFUCZero As Boolean
        Dim DoubleVal As Double
        Dim ExportActive As Boolean
        Process_MR_Message = False
        '
        ' Now process the result
        ExportActive = My.Forms.CF_Export.EE_Export_Active
        ' Export mode takes precedence over everything else: the reply is kept unparsed, indexed
        ' by the requested address, and no device field or panel is updated.
        If (ExportActive) Then
            AddrIndex = CType(myCommandInfo.Arguments(0), Integer)
            My.Forms.CF_Export.myIndex(AddrIndex) = myCommandInfo.Arguments(0)
            My.Forms.CF_Export.myValue(AddrIndex) = Reply
            ' Address 163 starts Timer2 on the export form; replies for other addresses only fill
            ' the myIndex and myValue arrays.
            If (AddrIndex = 163) Then
                My.Forms.CF_Export.Timer2.Enabled = True
                My.Forms.CF_Export.Timer2.Start()
            End If
            Exit Function
        End If
        Dim EELoadActive As Boolean = My.Forms.LTCalibration.EELoadActive
        If (EELoadActive) Then
            AddrIndex = CType(myCommandInfo.Arguments(0), Integer)
            ' While loading, addresses outside 98 to 119 are ignored and nothing else on the
            ' device is updated.
            If (AddrIndex >= 98 And AddrIndex <= 119) Then
                Select Case AddrIndex
                    Case 99, 101, 103, 105, 107, 109, 111, 113, 115, 117, 119
                        ' Odd addresses map to frequency slots counting down from 119: 119 gives
                        ' slot 0, 117 gives 1, and 99 gives (119-99)/2 = 10.
                        temp = (119 - AddrIndex) / 2
                        If (temp >= 0) Then
                            CheckFreqVal = (My.Forms.LTCalibration.txtFreqVal(temp) Is Nothing)
                            If (CheckFreqVal = False) Then
                                My.Forms.LTCalibration.FValue(temp) = Reply
                                ' FValue keeps the raw reply while the text box shows it scaled by
                                ' 100, so a reply of 0.1234 appears as 12.34.
                                My.Forms.LTCalibration.txtFreqVal(temp).Text = Format(Val(Reply) * 100, "##0.0#")
                            End If
                        End If
                        My.Forms.LTCalibration.ProgressBar1.PerformStep()
                        ' Receiving address 99 clears EELoadActive and hides the progress bar, so
                        ' any reply handled after it is dispatched by the Else branch below
                        ' instead.
                        If (AddrIndex = 99) Then
                            My.Forms.LTCalibration.EELoadActive = False
                            My.Forms.LTCalibration.ProgressBar1.Visible = False
                        End If
                    Case 98, 100, 102, 104, 106, 108, 110, 112, 114, 116, 118
                        ' Even addresses fill PFS slots the same way: 118 gives slot 0, 116 gives
                        ' 1, and 98 gives slot 10, with the same times-100 display.
                        temp = (118 - AddrIndex) / 2
                        If (temp >= 0) Then
                            CheckPFSZero = (My.Forms.LTCalibration.txtPFS(temp) Is Nothing)
                            If (CheckPFSZero = False) Then
                                My.Forms.LTCalibration.PFS(temp) = Reply
                                My.Forms.LTCalibration.txtPFS(temp).Text = Format(Val(Reply) * 100, "##0.0#")
                            End If
                        End If
                        My.Forms.LTCalibration.ProgressBar1.PerformStep()
                End Select
            End If
        Else
            ' Panel presence is sampled once, before dispatch. Each flag is True when that panel
            ' is not open, and the cases below reuse these flags.
            CheckCFZero = (CopyFilePanel.panelInstance Is Nothing)
            CheckLCDZero = (LCD_Panel.panelInstance Is Nothing)
            CheckFDirZero = (FindDirectoriesPanel.panelInstance Is Nothing)
            CheckFUCZero = (FUC_Panel.panelInstance Is Nothing)
            Select Case myCommandInfo.Arguments(0)
                Case "1"  'Serial Number 36 characters long
                    ' Replies of five characters or fewer are rejected and only logged to the
                    ' console, leaving the stored serial number unchanged.
                    If (Len(Reply) > 5) Then
                        allGiDevices(MainForm.CurDevInd).SerialNumber = Reply
                        ' Status bar rule: outside a run-all update, the label changes unless a
                        ' sync-all is running on a different device. During a run-all update, it
                        ' changes only in sync-all mode when CurDevIndexTmp equals the current
                        ' device index.
                        If Not (MainForm.RunAllPIupdateActive) Then
                            ' Update status bar
                            If Not (MainForm.SyncAllActive) Then
                                MainForm.ToolStripStatusLabel6.Text = "S/N: " + Reply
                            Else
                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                    MainForm.ToolStripStatusLabel6.Text = "S/N: " + Reply
                                End If
                            End If
                        Else
                            If (MainForm.SyncAllActive) Then
                                If MainForm.CurDevIndexTmp = MainForm.CurDevInd Then
                                    MainForm.ToolStripStatusLabel6.Text = "S/N: " + Reply
                                End If
                            End If
                        End If
                        If Not (CheckCFZero) Then
                            CopyFilePanel.GetInstance.lblSerialNumber.Text = allGiDevices(MainForm.CurDevInd).SerialNumber
                        End If
                        ' EditConfig boxes are filled only while ReadyToReadEE is set, and each
                        ' address has a fixed box, e.g. address 1 goes to box 0 and address 130 to
                        ' box 13.
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(0).Text = Reply
                        End If
                        Process_MR_Message = True
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "2"  ' Model number
                    If (Len(Reply) > 5) Then
                        allGiDevices(MainForm.CurDevInd).ModelNumber = Reply
                        If Not (CheckCFZero) Then
                            CopyFilePanel.GetInstance.lblModelNumber.Text = allGiDevices(MainForm.CurDevInd).ModelNumber
                        End If
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(1).Text = allGiDevices(MainForm.CurDevInd).ModelNumber
                        End If
                        Process_MR_Message = True
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "8"  'Rate
                    ' The rate reply lowers the transmit queue timer interval from 200 to 100 and
                    ' leaves any other interval alone. The reply itself is not checked, and the
                    ' function returns False.
                    If (MainForm.tmrTxQueue.Interval = 200) Then
                        MainForm.tmrTxQueue.Interval = 100
                    End If
                    If (My.Forms.EditConfig.ReadyToReadEE) Then
                        My.Forms.EditConfig.txtBoxes(2).Text = Reply
                    End If

                Case "26"  ' UD Unit K-Factor
                    ' Any non-empty reply is accepted for addresses 26 to 28 and stored as is.
                    ' Only the panel display interprets it.
                    If (Len(Reply) > 0) Then
                        allGiDevices(MainForm.CurDevInd).UDUnitKfactor = Reply
                        If Not (CheckFDirZero) Then
                            FindDirectoriesPanel.GetInstance.txtUDUfactor.Text = allGiDevices(MainForm.CurDevInd).UDUnitKfactor
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "27"  ' UD Unit Time Base
                    If (Len(Reply) > 0) Then
                        Dim myTimeBase As String
                        allGiDevices(MainForm.CurDevInd).UDUnitTimeBase = Reply
                        If Not (CheckFDirZero) Then
                            myTimeBase = "Minute"
                            DoubleVal = Val(Reply)
                            ' The reply is a time base in seconds. Values other than 1, 60, 3600
                            ' or 86400 fall back to the Minute default set above, so 120 shows as
                            ' Minute.
                            If (DoubleVal = 1) Then
                                myTimeBase = "Second"
                            ElseIf (DoubleVal = 60) Then
                                myTimeBase = "Minute"
                            ElseIf (DoubleVal = 3600) Then
                                myTimeBase = "Hour"
                            ElseIf (DoubleVal = 86400) Then
                                myTimeBase = "Day"
                            End If
                            FindDirectoriesPanel.GetInstance.cmbTimeBase.SelectedItem = myTimeBase
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "28"  ' UD Unit Use Density
                    If (Len(Reply) > 0) Then
                        allGiDevices(MainForm.CurDevInd).UDUnitUseDensity = Reply
                        If Not (CheckFDirZero) Then
                            ' Val turns a non-numeric reply into 0, so anything that does not
                            ' parse as a non-zero number leaves the box unchecked.
                            If (Val(allGiDevices(MainForm.CurDevInd).UDUnitUseDensity) = 0) Then
                                FindDirectoriesPanel.GetInstance.chbUseDensity.Checked = False
                            Else
                                FindDirectoriesPanel.GetInstance.chbUseDensity.Checked = True
                            End If
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "130"  ' User Tag Number
                    If (Len(Reply) > 0) Then
                        ' The same reply is stored as both tag number and tag name.
                        allGiDevices(MainForm.CurDevInd).UserTagNumber = Reply
                        allGiDevices(MainForm.CurDevInd).UserTagName = Reply
                        If Not (CheckCFZero) Then
                            CopyFilePanel.GetInstance.lblTagNumber.Text = allGiDevices(MainForm.CurDevInd).UserTagNumber
                        End If
                        If Not (CheckFUCZero) Then
                            FUC_Panel.GetInstance.TextBox2P.Text = allGiDevices(MainForm.CurDevInd).UserTagNumber
                        End If
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(13).Text = Reply
                        End If
                        Process_MR_Message = True
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "70"
                    If (Len(Reply) > 0) Then
                        ' Only a value of exactly 1 marks the first total as locked; 0, 2 or text
                        ' all unlock it.
                        If (Val(Reply) = 1) Then
                            allGiDevices(MainForm.CurDevInd).Total1Locked = True
                        Else
                            allGiDevices(MainForm.CurDevInd).Total1Locked = False
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "80"
                    If (Len(Reply) > 0) Then
                        ' Same rule as address 70, applied to the second total.
                        If (Val(Reply) = 1) Then
                            allGiDevices(MainForm.CurDevInd).Total2Locked = True
                        Else
                            allGiDevices(MainForm.CurDevInd).Total2Locked = False
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "135"  ' Full scale Flow
                    If (Len(Reply) > 0) Then
                        ' Full-scale flow is stored only when strictly positive. Zero, a negative
                        ' value or non-numeric text is logged, and the previous value is kept.
                        If (Val(Reply) > 0) Then
                            allGiDevices(MainForm.CurDevInd).FullScaleFlow = Reply
                        Else
                            System.Console.WriteLine("Data not valid: " + Reply)
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "34"  ' Add Save Set Point
                    If (Len(Reply) > 0) Then
                        ' Zero is accepted here, unlike full-scale flow. The panel shows the set
                        ' point times 100, so a reply of 0.75 appears as 75.
                        If (Val(Reply) >= 0) Then
                            allGiDevices(MainForm.CurDevInd).SavedSetPoint = Reply
                            If Not (CheckFUCZero) Then
                                FUC_Panel.GetInstance.TextBox3P.Text = CType(Val(Reply) * 100, String)
                            End If
                        Else
                            System.Console.WriteLine("Data not valid: " + Reply)
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "125"  ' Add Flowing Fluid
                    If (Len(Reply) > 0) Then
                        allGiDevices(MainForm.CurDevInd).Other_Fluid_Name = Reply
                        If Not (CheckCFZero) Then
                            CopyFilePanel.GetInstance.lblFlowingFluid.Text = allGiDevices(MainForm.CurDevInd).Other_Fluid_Name
                        End If
                        If Not (CheckFUCZero) Then
                            FUC_Panel.GetInstance.TextBox3T.Text = allGiDevices(MainForm.CurDevInd).Other_Fluid_Name
                        End If
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(7).Text = Reply
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "120"  ' A Name of Mated TP
                    If (Len(Reply) > 0) Then
                        allGiDevices(MainForm.CurDevInd).MatedDeviceSerNumber = Reply
                        If Not (CheckCFZero) Then
                            ' The copy-file label receives the raw reply rather than the stored
                            ' field, though both hold the same text.
                            CopyFilePanel.GetInstance.lblTPOption.Text = Reply
                        End If
                        If Not (CheckFUCZero) Then
                            FUC_Panel.GetInstance.TextBox2T.Text = allGiDevices(MainForm.CurDevInd).MatedDeviceSerNumber
                        End If
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(8).Text = Reply
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "126"
                    If (Len(Reply) > 0) Then
                        ' Addresses 126 to 129 are not stored on the device. They only fill boxes
                        ' 9 to 12 of the configuration editor while it is reading.
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(9).Text = Reply
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "127"
                    If (Len(Reply) > 0) Then
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(10).Text = Reply
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "128"
                    If (Len(Reply) > 0) Then
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(11).Text = Reply
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "129"
                    If (Len(Reply) > 0) Then
                        If (My.Forms.EditConfig.ReadyToReadEE) Then
                            My.Forms.EditConfig.txtBoxes(12).Text = Reply
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "26"
                Case "28"   'Address 28 "Default LCD indication with error 01,02"
                    If (Len(Reply) > 0) Then
                        allGiDevices(MainForm.CurDevInd).LCD_Mask = Reply
                        If Not (CheckLCDZero) Then
                            temp2 = CType(Reply, Integer)
                            For i = 0 To 12
                                iTemp = 1 << i
                                iTempMask = iTemp And temp2
                                If (iTempMask > 0) Then
                                    LCD_Panel.GetInstance.chkMask(i).Checked = True
                                Else
                                    LCD_Panel.GetInstance.chkMask(i).Checked = False
                                End If
                            Next
                        End If
                    Else
                        System.Console.WriteLine("Data not valid: " + Reply)
                    End If
                Case "29"
                Case Else
            End Select
        End If
    End Function

    ''' <summary>
    ''' Parses an FC reply of the form FC:text. The text after the first colon is stored as the
    ''' flow-units conditions, shown in the status bar, and selected in the directories panel combo
    ''' when that panel exists. A missing colon, wrong prefix or empty remainder logs a message and
    ''' returns False.
    ''' </summary>
    Friend Function Process_FC_Message(Reply As String) As Boolean
        Dim InStrPos, PartCount As Integer
        Dim CheckFDirZero As Boolean
        Dim PartA, MyDelimiter, MyCommand As String
        Process_FC_Message = False
        MyDelimiter = ":"
        CheckFDirZero = False
        Dim MyMsgCount As Integer = 1
        CheckFDirZero = (FindDirectoriesPanel.panelInstance Is Nothing)
        '    
        InStrPos = InStr(Reply, MyDelimiter)
        ' InStr is 1-based and returns 0 when there is no colon. A colon in the first position
        ' gives an empty prefix, which then fails the FC check.
        If InStrPos > 0 Then
            'Make sure first 2 characters are: "FC"
            PartA = Left(Reply, InStrPos - 1)       'Do not want to include the ":"
            If (PartA = "FC") Then
                ' Everything after the first colon is kept, so FC:A:B yields A:B.
                MyCommand = Mid(Reply, InStrPos + 1)
                If Len(MyCommand) > 0 Then
                    allGiDevices(MainForm.CurDevInd).FlowUnitsConditions = MyCommand
                    MainForm.ToolStripStatusLabel14.Text = "FC: " + MyCommand
                    PartCount = PartCount + 1
                    If Not (CheckFDirZero) Then
                        FindDirectoriesPanel.panelInstance.cmbKFMode.SelectedItem = allGiDevices(MainForm.CurDevInd).FlowUnitsConditions
                    End If
                Else
                    System.Console.WriteLine("Argument#3 is missing")
                    Exit Function
                End If
            Else
                System.Console.WriteLine("Command is not: FC")
                Exit Function
            End If
        Else
            System.Console.WriteLine("Delimiter ':' is missing")
            Exit Function
        End If
        ' PartCount starts at 0 and can only reach 1, so the result is True exactly when the
        ' argument was stored.
        If PartCount = MyMsgCount Then
            Process_FC_Message = True
        End If
        '
    End Function

    ''' <summary>
    ''' Uses the same parsing as Process_FC_Message for a U reply, storing the remainder as the
    ''' volumetric flow units. It also sets myCommandInfo.ValidationField and updates the DL_FromEE
    ''' label while that form is active.
    ''' </summary>
    Friend Function Process_U_Message(Reply As String) As Boolean
        Dim CheckVolUnits As Boolean
        Dim InStrPos, PartCount As Integer
        Dim PartA, MyDelimiter, MyCommand As String
        Process_U_Message = False
        MyDelimiter = ":"
        CheckVolUnits = False
        Dim MyMsgCount As Integer = 1
        '    
        InStrPos = InStr(Reply, MyDelimiter)
        ' CheckVolUnits is True when the directories panel is not open, like CheckFDirZero in the
        ' FC handler.
        CheckVolUnits = (FindDirectoriesPanel.panelInstance Is Nothing)
        If InStrPos > 0 Then
            'Make sure first character is: "U"
            PartA = Left(Reply, InStrPos - 1)       'Do not want to include the ":"
            If (PartA = "U") Then
                MyCommand = Mid(Reply, InStrPos + 1)
                If Len(MyCommand) > 0 Then
                    allGiDevices(MainForm.CurDevInd).VolFlowUnits = MyCommand
                    PartCount = PartCount + 1
                    ' ValidationField is set only after a non-empty unit was stored, so a failed
                    ' parse leaves its previous value in place.
                    myCommandInfo.ValidationField = "U"
                    If (My.Forms.DL_FromEE.DL_Active) Then
                        My.Forms.DL_FromEE.lblEU.Text = allGiDevices(MainForm.CurDevInd).VolFlowUnits
                    End If
                    If Not (CheckVolUnits) Then
                        FindDirectoriesPanel.panelInstance.cmbVolUnits.SelectedItem = allGiDevices(MainForm.CurDevInd).VolFlowUnits
                    End If
                Else
                    System.Console.WriteLine("Argument#3 is missing")
                    Exit Function
                End If
            Else
                System.Console.WriteLine("Command is not: U")
                Exit Function
            End If
        Else
            System.Console.WriteLine("Delimiter ':' is missing")
            Exit Function
        End If
        If PartCount = MyMsgCount Then
            Process_U_Message = True
        End If
    End Function
#End Region

End Class
