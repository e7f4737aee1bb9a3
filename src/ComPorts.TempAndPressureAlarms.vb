' Parses the text replies to temperature alarm (TA) and pressure alarm (PA) commands and copies
' the values into the current device's entry in allGiDevices, and into the matching alarm panel
' when that panel exists. Each function branches on the first argument of the command that was
' sent, read from myCommandInfo, so myCommandInfo must describe the command this reply answers
' before either function is called. A reply is a prefix, a colon, then one value or a
' comma-separated list, and the prefix must match the branch. The two functions share one layout;
' the PA one also converts pressure values from pascals to psi.
Imports System.IO.Ports

Partial Public Class ComPorts
    ''' <summary>
    ''' Picks a branch by myCommandInfo.Arguments(0) and then checks the reply's prefix against it.
    ''' Only the "s" branch can return True, and only when all five fields are parsed. Every other
    ''' outcome returns False: a wrong prefix, a missing field, an argument count that doesn't
    ''' match, or an Arguments(0) value no Case names (the match is case-sensitive, so "S" is not
    ''' "s").
    ''' </summary>
    Friend Function Process_TA_Message(ByVal Reply As String) As Boolean
        ' Argument count of the bare query commands; the "b", "a" and "h"/"l" branches instead
        ' expect two arguments.
        Const NumOfArgBar As Integer = 1
        ' Number of fields in a full "TAS:" status reply, compared with FirstArgCount at the end
        ' of the "s" branch.
        Const NumOfArgReal As Integer = 5
        Dim RealArg As String, Delimiter As String
        Dim FirstArgCount As Integer
        Dim FirstArgSt As Integer
        Dim NotVisible As Boolean
        Delimiter = ":"
        Dim ExecuteSucceed As Boolean = False
        ' Read once at the start, so panel controls are written only if the panel instance already
        ' exists at that point. The device record is updated either way.
        NotVisible = (TempAlarmPanel.panelInstance Is Nothing)
        Dim FirstArgSubstring As String
        Dim ExpectedArgCount As Integer
        ' Each branch first splits at the first ':' in the reply. Anything after it, including
        ' further colons, stays in the remainder.
        Select Case myCommandInfo.Arguments(0)
            ' Full status reply, e.g. "TAS:E,10,40,5,1": mode, low limit, high limit, delay,
            ' latch.
            Case "s"
                If myCommandInfo.NumOfArg = NumOfArgBar Then
                    ExpectedArgCount = NumOfArgReal
                    ' For "TAS:E,10,40,5,1", InStr returns 4, so Left(Reply, 3) gives "TAS" and
                    ' Mid from 5 gives "E,10,40,5,1".
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "TAS" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)

                            ' From here on the fields are split at commas. Each step takes the
                            ' text before the next comma and keeps the text after it.
                            Delimiter = ","
                            FirstArgSt = InStr(FirstArgSubstring, Delimiter)
                            If FirstArgSt > 0 Then
                                RealArg = Microsoft.VisualBasic.Left(FirstArgSubstring, FirstArgSt - 1)
                                If NotVisible = False Then
                                    ' Any mode other than "E" checks Disabled, so an
                                    ' unexpected value shows as the other mode.
                                    If RealArg = "E" Then
                                        TempAlarmPanel.GetInstance().RadioButton1.Checked = True
                                    Else
                                        TempAlarmPanel.GetInstance().RadioButton2.Checked = True
                                    End If
                                End If
                                ' FirstArgCount counts each field taken; in the example it is 1
                                ' after "E".
                                FirstArgSubstring = Microsoft.VisualBasic.Mid(FirstArgSubstring, FirstArgSt + 1)
                                FirstArgCount = FirstArgCount + 1

                                FirstArgSt = InStr(FirstArgSubstring, Delimiter) 'don't include Delimiter
                                If FirstArgSt > 0 Then
                                    RealArg = Microsoft.VisualBasic.Left(FirstArgSubstring, FirstArgSt - 1)
                                    ' Limits are stored as the raw field text without a numeric
                                    ' check. Fields already stored stay stored if a later field is
                                    ' missing and the function returns early.
                                    allGiDevices(MainForm.CurDevInd).LowTempAlarmLimit = RealArg
                                    If NotVisible = False Then TempAlarmPanel.GetInstance().txtAlarmLTL.Text = RealArg
                                    FirstArgSubstring = Microsoft.VisualBasic.Mid(FirstArgSubstring, FirstArgSt + 1)
                                    FirstArgCount = FirstArgCount + 1

                                    FirstArgSt = InStr(FirstArgSubstring, Delimiter) 'don't include Delimiter
                                    If FirstArgSt > 0 Then
                                        RealArg = Microsoft.VisualBasic.Left(FirstArgSubstring, FirstArgSt - 1)
                                        allGiDevices(MainForm.CurDevInd).HighTempAlarmLimit = RealArg
                                        If NotVisible = False Then TempAlarmPanel.GetInstance().txtAlarmHTL.Text = RealArg
                                        FirstArgSubstring = Microsoft.VisualBasic.Mid(FirstArgSubstring, FirstArgSt + 1)
                                        FirstArgCount = FirstArgCount + 1

                                        ' The delay field needs a comma after it, so at least one
                                        ' more field must follow. A reply that ends after the
                                        ' delay is reported as a missing argument.
                                        FirstArgSt = InStr(FirstArgSubstring, Delimiter) 'don't include Delimiter
                                        If FirstArgSt > 0 Then
                                            If Len(FirstArgSubstring) > 0 Then
                                                RealArg = Microsoft.VisualBasic.Left(FirstArgSubstring, FirstArgSt - 1)
                                                allGiDevices(MainForm.CurDevInd).TempAlarmDelay = RealArg
                                                ' Val reads the leading number of the field, e.g.
                                                ' "5" gives 5. A NumericUpDown rejects a value
                                                ' outside its Minimum..Maximum with an exception.
                                                If NotVisible = False Then TempAlarmPanel.GetInstance().NumericUpDown1.Value = Val(RealArg)
                                                FirstArgCount = FirstArgCount + 1
                                                FirstArgSubstring = Microsoft.VisualBasic.Mid(FirstArgSubstring, FirstArgSt + 1)

                                                If Len(FirstArgSubstring) > 0 Then
                                                    RealArg = FirstArgSubstring
                                                    ' The latch field is everything after the fourth
                                                    ' comma. Val yields 1 only for text starting with 1,
                                                    ' so "1" sets True, while "0", "" after trimming, or
                                                    ' non-numeric text sets False.
                                                    allGiDevices(MainForm.CurDevInd).TempAlarmLatch = (Val(RealArg) = 1)
                                                    If NotVisible = False Then TempAlarmPanel.GetInstance().CheckBox3.Checked = allGiDevices(MainForm.CurDevInd).TempAlarmLatch
                                                    FirstArgCount = FirstArgCount + 1
                                                Else
                                                    Console.WriteLine("Argument#6 is missing")
                                                    ' Returning here leaves the mode, limits and delay
                                                    ' already written to the device and panel.
                                                    Return ExecuteSucceed
                                                End If
                                            Else
                                                Console.WriteLine("Argument#5 is missing")
                                                Return ExecuteSucceed
                                            End If
                                        Else
                                            Console.WriteLine("Argument#5 is missing")
                                            Return ExecuteSucceed
                                        End If
                                    Else
                                        Console.WriteLine("Argument#4 is missing")
                                        Return ExecuteSucceed
                                    End If
                                Else
                                    Console.WriteLine("Argument#3 is missing")
                                    Return ExecuteSucceed
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: ta")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                    ' In the example, all five fields were taken, so FirstArgCount is 5 and the
                    ' call succeeds.
                    If FirstArgCount = ExpectedArgCount Then ExecuteSucceed = True
                End If
            ' Latch reply "TAB:1" or "TAB:0", sent for a two-argument command. Val of the
            ' remainder equal to 1 sets the latch; any other text clears it.
            Case "b"
                'display TAB,1 or TAB,0
                If myCommandInfo.NumOfArg = 2 Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "TAB" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                            If Len(FirstArgSubstring) > 0 Then
                                If Val(FirstArgSubstring) = 1 Then
                                    allGiDevices(MainForm.CurDevInd).TempAlarmLatch = True
                                Else
                                    allGiDevices(MainForm.CurDevInd).TempAlarmLatch = False
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: TA,B")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed

                    End If
                End If
            ' Delay reply "TAA:#" for a two-argument command.
            Case "a"
                'display TAA,#
                'modify TAA,#
                If myCommandInfo.NumOfArg = 2 Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "TAA" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                            If Len(FirstArgSubstring) > 0 Then
                                ' A negative delay such as "TAA:-3" is skipped without a message.
                                ' A value of zero or more is stored as the raw remainder text.
                                If Val(FirstArgSubstring) >= 0 Then
                                    allGiDevices(MainForm.CurDevInd).TempAlarmDelay = FirstArgSubstring
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: TA,A")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                End If

            ' Enable/disable reply with prefix "TA". The remainder is only checked for being
            ' non-empty; nothing is stored in this branch.
            Case "E", "D"
                'modify TA,E or TA,D
                If myCommandInfo.NumOfArg = NumOfArgBar Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "TA" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                            If Len(FirstArgSubstring) > 0 Then
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: TA,E or TA,D")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                End If

            ' The prefix, not Arguments(0), decides which limit is written. "TAH:45" sets
            ' HighTempAlarmLimit to "45" even if the command argument was "l".
            Case "h", "l"
                'modify TA,H,# or TA,L,#
                If myCommandInfo.NumOfArg = 2 Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        ' Unlike the other branches, this one has no length check, so a reply such
                        ' as "TAH:" stores an empty string.
                        FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                        If RealArg = "TAH" Then
                            allGiDevices(MainForm.CurDevInd).HighTempAlarmLimit = FirstArgSubstring
                        ElseIf RealArg = "TAL" Then
                            allGiDevices(MainForm.CurDevInd).LowTempAlarmLimit = FirstArgSubstring
                        Else
                            Console.WriteLine("Command is not: TA,H or TA,L")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                Else
                    ' This is the only branch that logs an argument-count mismatch; the others
                    ' fall through silently and return False.
                    Console.WriteLine("Wrong number of arguments")
                    Return ExecuteSucceed
                End If


            ' Reply with prefix "TAR"; the remainder is checked only for being non-empty, and
            ' nothing is stored.
            Case "r"
                If myCommandInfo.NumOfArg = NumOfArgBar Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "TAR" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                            If Len(FirstArgSubstring) > 0 Then
                                If FirstArgSubstring = "N" Or FirstArgSubstring = "L" Or FirstArgSubstring = "H" Or FirstArgSubstring = "D" Then
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: TA,R")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                End If
        End Select
        ' Reached by every branch that did not return early; ExecuteSucceed is still False unless
        ' the "s" check above set it.
        Return ExecuteSucceed
    End Function
    ''' <summary>
    ''' Same branch layout as Process_TA_Message, working on the "PA" prefixes and PresAlarmPanel.
    ''' Pressure limits arrive in pascals and are stored and shown as psi text. Only the full "PAS:"
    ''' reply can return True.
    ''' </summary>
    Friend Function Process_PA_Message(ByVal Reply As String) As Boolean
        Const NumOfArgBar As Integer = 1
        Const NumOfArgReal As Integer = 5
        Dim RealArg As String
        Dim FirstArgCount As Integer
        Dim FirstArgSt As Integer
        Dim NotVisible As Boolean
        Dim PasValue As Double
        Dim Delimiter As String
        Dim ExecuteSucceed As Boolean = False
        Delimiter = ":"
        ' Panel controls are written only if PresAlarmPanel's instance exists now; the device
        ' record is updated regardless.
        NotVisible = (PresAlarmPanel.panelInstance Is Nothing)
        Dim FirstArgSubstring As String
        Dim ExpectedArgCount As Integer
        Select Case myCommandInfo.Arguments(0)
            Case "s"
                If myCommandInfo.NumOfArg = NumOfArgBar Then
                    ' A full "PAS:" reply has five fields, e.g. "PAS:E,3447.3785,100000,10,1".
                    ExpectedArgCount = NumOfArgReal
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "PAS" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)

                            ' After the prefix, fields are split at commas, and each step drops
                            ' the field it has just read.
                            Delimiter = ","
                            FirstArgSt = InStr(FirstArgSubstring, Delimiter)
                            If FirstArgSt > 0 Then
                                RealArg = Microsoft.VisualBasic.Left(FirstArgSubstring, FirstArgSt - 1)
                                ' Unlike the TA handler, the mode text is stored on the device as
                                ' received, whatever its value.
                                allGiDevices(MainForm.CurDevInd).PresAlarmMode = RealArg
                                If NotVisible = False Then
                                    If RealArg = "E" Then
                                        PresAlarmPanel.GetInstance().RadioButton1.Checked = True
                                    Else
                                        ' A non-"E" mode only clears RadioButton1 here, instead of
                                        ' checking a second button.
                                        PresAlarmPanel.GetInstance().RadioButton1.Checked = False
                                    End If
                                End If
                                FirstArgSubstring = Microsoft.VisualBasic.Mid(FirstArgSubstring, FirstArgSt + 1)
                                FirstArgCount = FirstArgCount + 1

                                FirstArgSt = InStr(FirstArgSubstring, Delimiter) 'don't include Delimiter
                                If FirstArgSt > 0 Then
                                    RealArg = Microsoft.VisualBasic.Left(FirstArgSubstring, FirstArgSt - 1)
                                    ' Divides by 6894.757 pascals per psi. In the example,
                                    ' 3447.3785 Pa becomes 0.5 psi.
                                    PasValue = Val(RealArg) / 6894.757
                                    ' "####.###" keeps at most three decimals and drops leading
                                    ' zeros, so 0.5 psi is stored as ".5" and 100000 Pa
                                    ' (14.50377... psi) as "14.504".
                                    allGiDevices(MainForm.CurDevInd).LowPresAlarmLimit = Format(PasValue, "####.###") 'Pa to psi (rounding to 3 digits)
                                    If NotVisible = False Then PresAlarmPanel.GetInstance().txtAlarmLPL.Text = Format(PasValue, "####.###") 'Pa to psi (rounding to 3 digits)
                                    FirstArgSubstring = Microsoft.VisualBasic.Mid(FirstArgSubstring, FirstArgSt + 1)
                                    FirstArgCount = FirstArgCount + 1

                                    FirstArgSt = InStr(FirstArgSubstring, Delimiter) 'don't include Delimiter
                                    If FirstArgSt > 0 Then
                                        RealArg = Microsoft.VisualBasic.Left(FirstArgSubstring, FirstArgSt - 1)
                                        PasValue = Val(RealArg) / 6894.757
                                        allGiDevices(MainForm.CurDevInd).HighPresAlarmLimit = Format(PasValue, "####.###") 'Pa to psi (rounding to 3 digits)
                                        If NotVisible = False Then PresAlarmPanel.GetInstance().txtAlarmHPL.Text = Format(PasValue, "####.###") 'Pa to psi (rounding to 3 digits)
                                        FirstArgSubstring = Microsoft.VisualBasic.Mid(FirstArgSubstring, FirstArgSt + 1)
                                        FirstArgCount = FirstArgCount + 1

                                        ' As in the TA reply, the delay must be followed by a
                                        ' comma and a fifth field, or the reply fails here.
                                        FirstArgSt = InStr(FirstArgSubstring, Delimiter) 'don't include Delimiter
                                        If FirstArgSt > 0 Then
                                            If Len(FirstArgSubstring) > 0 Then
                                                RealArg = Microsoft.VisualBasic.Left(FirstArgSubstring, FirstArgSt - 1)
                                                allGiDevices(MainForm.CurDevInd).PresAlarmDelay = RealArg
                                                ' The delay is stored as raw text; only the panel
                                                ' gets the numeric Val of it, which must lie within
                                                ' the NumericUpDown's range.
                                                If NotVisible = False Then PresAlarmPanel.GetInstance().NumericUpDown1.Value = Val(RealArg)
                                                FirstArgCount = FirstArgCount + 1
                                                FirstArgSubstring = Microsoft.VisualBasic.Mid(FirstArgSubstring, FirstArgSt + 1)

                                                If Len(FirstArgSubstring) > 0 Then
                                                    RealArg = FirstArgSubstring
                                                    ' Latch is True only when the trailing field reads
                                                    ' as 1 by Val; in the example, "1" sets it.
                                                    allGiDevices(MainForm.CurDevInd).PresAlarmLatch = (Val(RealArg) = 1)
                                                    If NotVisible = False Then PresAlarmPanel.GetInstance().CheckBox3.Checked = allGiDevices(MainForm.CurDevInd).PresAlarmLatch
                                                    ' FirstArgCount reaches 5 here, which the check
                                                    ' after the parse needs for success.
                                                    FirstArgCount = FirstArgCount + 1
                                                Else
                                                    Console.WriteLine("Argument#6 is missing")
                                                    Return ExecuteSucceed
                                                End If
                                            Else
                                                Console.WriteLine("Argument#5 is missing")
                                                Return ExecuteSucceed
                                            End If
                                        Else
                                            Console.WriteLine("Argument#5 is missing")
                                            Return ExecuteSucceed
                                        End If
                                    Else
                                        Console.WriteLine("Argument#4 is missing")
                                        Return ExecuteSucceed
                                    End If
                                Else
                                    Console.WriteLine("Argument#3 is missing")
                                    Return ExecuteSucceed
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: ta")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                    ' Fields written before any early return above remain on the device and panel
                    ' even though the result is False.
                    If FirstArgCount = ExpectedArgCount Then ExecuteSucceed = True
                End If
            ' Latch reply "PAB:1" or "PAB:0" for a two-argument command; only text whose Val is 1
            ' sets the latch.
            Case "b"
                'display PAB,1 or PAB,0
                If myCommandInfo.NumOfArg = 2 Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "PAB" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                            If Len(FirstArgSubstring) > 0 Then
                                If Val(FirstArgSubstring) = 1 Then
                                    allGiDevices(MainForm.CurDevInd).PresAlarmLatch = True
                                Else
                                    allGiDevices(MainForm.CurDevInd).PresAlarmLatch = False
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: PA,B")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                End If
            ' Delay reply "PAA:#" for a two-argument command.
            Case "a"
                'display PAA,#
                'modify PAA,#
                If myCommandInfo.NumOfArg = 2 Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "PAA" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                            If Len(FirstArgSubstring) > 0 Then
                                ' A negative delay is skipped silently; otherwise the remainder is
                                ' stored as raw text, not as a converted number.
                                If Val(FirstArgSubstring) >= 0 Then
                                    allGiDevices(MainForm.CurDevInd).PresAlarmDelay = FirstArgSubstring
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: PA,A")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                End If

            ' Mode reply with prefix "PA". Unlike the TA counterpart, any non-empty remainder is
            ' stored as the mode.
            Case "E", "D"
                'modify PA,E or PA,D
                If myCommandInfo.NumOfArg = NumOfArgBar Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "PA" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                            If Len(FirstArgSubstring) > 0 Then
                                allGiDevices(MainForm.CurDevInd).PresAlarmMode = FirstArgSubstring
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: PA,E or PA,D")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                End If

            ' The prefix chooses the limit: "PAH" writes the high limit, "PAL" the low one,
            ' whatever Arguments(0) was.
            Case "h", "l"
                'modify PA,H,# or PA,L,#
                If myCommandInfo.NumOfArg = 2 Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                        If RealArg = "PAH" Then
                            ' Same pascal-to-psi conversion and format as the "s" branch. An empty
                            ' remainder gives Val 0, so the stored text is whatever the format
                            ' produces for zero.
                            PasValue = Val(FirstArgSubstring) / 6894.757
                            allGiDevices(MainForm.CurDevInd).HighPresAlarmLimit = Format(PasValue, "####.###") 'Pa to psi (rounding to 3 digits)
                        ElseIf RealArg = "PAL" Then
                            PasValue = Val(FirstArgSubstring) / 6894.757
                            allGiDevices(MainForm.CurDevInd).LowPresAlarmLimit = Format(PasValue, "####.###") 'Pa to psi (rounding to 3 digits)
                        Else
                            Console.WriteLine("Command is not: PA,H or PA,L")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                Else
                    ' The only argument-count mismatch that is logged; mismatches in other
                    ' branches return False silently.
                    Console.WriteLine("Wrong number of arguments")
                    Return ExecuteSucceed
                End If


            ' Reply with prefix "PAR"; only a non-empty remainder is required, and no value is
            ' stored.
            Case "r"
                If myCommandInfo.NumOfArg = NumOfArgBar Then
                    ExpectedArgCount = NumOfArgBar
                    FirstArgSt = InStr(Reply, Delimiter) 'don't include Delimiter

                    If FirstArgSt > 0 Then
                        RealArg = Microsoft.VisualBasic.Left(Reply, FirstArgSt - 1)
                        If RealArg = "PAR" Then

                            'continue parsing the reply from GI
                            FirstArgSubstring = Microsoft.VisualBasic.Mid(Reply, FirstArgSt + 1)
                            If Len(FirstArgSubstring) > 0 Then
                                If FirstArgSubstring = "N" Or FirstArgSubstring = "L" Or FirstArgSubstring = "H" Or FirstArgSubstring = "D" Then
                                End If
                            Else
                                Console.WriteLine("Argument#1 is missing")
                                Return ExecuteSucceed
                            End If
                        Else
                            Console.WriteLine("Command is not: PA,R")
                            Return ExecuteSucceed
                        End If
                    Else
                        Console.WriteLine("Delimiter ':' is missing")
                        Return ExecuteSucceed
                    End If
                End If
        End Select
        ' False unless the "s" branch counted all five fields.
        Return ExecuteSucceed
    End Function

End Class
