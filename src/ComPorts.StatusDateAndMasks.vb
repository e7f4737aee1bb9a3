' Parses text replies of the form prefix:data, checks the prefix against the expected command, and
' copies the data fields into controls on the NG, DT, AER and SEM panels. Each function reads the
' shared myCommandInfo, which must already describe the command whose reply is being parsed. From
' it the function chooses which reply form to expect, whether to update the display, or both. A
' panel is written only when its panelInstance is not Nothing; otherwise the reply is still
' validated. Every function counts the fields it accepted and returns True only when that count
' equals the number its reply form needs. It logs the reason to the console and returns False on
' the first missing or malformed part.
Partial Public Class ComPorts

    ''' <summary>
    ''' Handles NG replies whose layout is chosen by the first command argument. The m, d and g
    ''' forms expect one field after the colon, and the f and r forms expect two fields separated by
    ''' a comma. Any other letter matches no Case, leaves cntr and ExpectedFields both at zero, and
    ''' so returns True without reading Reply.
    ''' </summary>
    Friend Function Process_NG_Message(ByVal Reply As String) As Boolean
        Dim cntr As Integer
        Dim ExpectedFields As Integer
        Dim sValue As String
        Dim NextDelimiter As Integer
        Dim PanelClosed As Boolean
        Dim Delimiter As String
        ' Starts False so that every early Return reports failure without having to set it.
        Dim SuccessfullyParsed As Boolean = False


        Delimiter = ":" ' a Colon

        ' The panel state is taken once here and tested before each write. The parse and the
        ' return value are the same whether or not the panel is open; only the display updates
        ' depend on it.
        If NG_Panel.panelInstance Is Nothing Then
            PanelClosed = True
        Else
            PanelClosed = False
        End If
        ' The letter compared here is the first command argument, and the prefix checked inside
        ' each Case is NG followed by the same letter in upper case.
        Select Case myCommandInfo.Arguments(0)

            Case "m" ' TIO Priming

                ExpectedFields = 1

                ' InStr is 1-based and returns 0 when the colon is absent. For "NGM:1" it returns
                ' 4, so Left$ takes "NGM" and Mid$ from position 5 takes "1".
                NextDelimiter = InStr(Reply, Delimiter)

                If NextDelimiter > 0 Then

                    sValue = Left$(Reply, NextDelimiter - 1)

                    If sValue = "NGM" Then

                        sValue = Mid$(Reply, NextDelimiter + 1)

                        If Len(sValue) > 0 Then

                            ' Display updates happen only when the command carried exactly one
                            ' argument. With other counts the field is still validated and
                            ' counted, so the return value does not depend on NumOfArg.
                            If myCommandInfo.NumOfArg = 1 Then

                                If Not PanelClosed Then

                                    ' Val reads the leading number of the text, so "0" selects
                                    ' RadioButton1 and "1" or "2" selects RadioButton2. Text with
                                    ' no leading digits, such as "x", also gives 0 and selects
                                    ' RadioButton1.
                                    If Val(sValue) = 0 Then

                                        NG_Panel.GetInstance().RadioButton1.Checked = True

                                    Else

                                        NG_Panel.GetInstance().RadioButton2.Checked = True

                                    End If

                                End If
                            End If

                            ' The field is counted even when nothing was written, because the
                            ' count measures what the reply contained, not what was displayed.
                            cntr = cntr + 1

                        Else
                            Console.WriteLine("Data Field #1is missing")
                            Return SuccessfullyParsed

                        End If
                    Else
                        Console.WriteLine("Command is not: NG,M")
                        Return SuccessfullyParsed
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SuccessfullyParsed

                End If

            Case "d" ' TIO Pressure/Vacuum Supply Level

                ExpectedFields = 1

                NextDelimiter = InStr(Reply, Delimiter)

                If NextDelimiter > 0 Then

                    sValue = Left$(Reply, NextDelimiter - 1)

                    If sValue = "NGD" Then

                        ' The whole remainder after the first colon is shown as is, including any
                        ' further colons or spaces; only an empty remainder is rejected.
                        sValue = Mid$(Reply, NextDelimiter + 1)

                        If Len(sValue) > 0 Then

                            If myCommandInfo.NumOfArg = 1 Then

                                If Not PanelClosed Then

                                    NG_Panel.GetInstance().TextBox1.Text = sValue

                                End If
                            End If

                            cntr = cntr + 1

                        Else
                            Console.WriteLine("Data Field #1is missing")
                            Return SuccessfullyParsed

                        End If
                    Else
                        Console.WriteLine("Command is not: NG,D")
                        Return SuccessfullyParsed
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SuccessfullyParsed

                End If


            Case "g" ' Driver Board Generated Pressure/Vacuum

                ExpectedFields = 1

                NextDelimiter = InStr(Reply, Delimiter)

                If NextDelimiter > 0 Then

                    sValue = Left$(Reply, NextDelimiter - 1)

                    If sValue = "NGG" Then

                        sValue = Mid$(Reply, NextDelimiter + 1)

                        If Len(sValue) > 0 Then

                            If myCommandInfo.NumOfArg = 1 Then

                                If Not PanelClosed Then

                                    NG_Panel.GetInstance().TextBox2.Text = sValue

                                End If
                            End If

                            cntr = cntr + 1

                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return SuccessfullyParsed

                        End If
                    Else
                        Console.WriteLine("Command is not: NG,G")
                        Return SuccessfullyParsed
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SuccessfullyParsed

                End If


            Case "f" 'TIO Software Revision

                ' Two fields separated by a comma are expected after the colon. For example,
                ' "NGF:1.20,3.4" puts "1.20" in TextBox3 and "3.4" in TextBox4.
                ExpectedFields = 2

                NextDelimiter = InStr(Reply, Delimiter)

                If NextDelimiter > 0 Then

                    sValue = Left$(Reply, NextDelimiter - 1)

                    If sValue = "NGF" Then

                        Dim RestOfMessage As String

                        RestOfMessage = Mid$(Reply, NextDelimiter + 1)

                        ' Reassigning Delimiter switches the split character from the colon to the
                        ' comma for the rest of this Case; the colon search has already been done.
                        Delimiter = ","

                        NextDelimiter = InStr(RestOfMessage, Delimiter)

                        If NextDelimiter > 0 Then  'Then get 1st data field

                            ' The first field is not length-checked, so a reply such as "NGF:,3.4"
                            ' writes an empty TextBox3 and still counts the field.
                            sValue = Left$(RestOfMessage, NextDelimiter - 1)

                            If myCommandInfo.NumOfArg = 1 Then

                                If Not PanelClosed Then

                                    NG_Panel.GetInstance().TextBox3.Text = sValue

                                End If
                            End If

                            cntr = cntr + 1

                            ' Mid$ takes everything after the first comma, so later commas stay in
                            ' the second field: "NGF:1,2,3" gives TextBox4 the text "2,3".
                            sValue = Mid$(RestOfMessage, NextDelimiter + 1)

                            If Len(sValue) > 0 Then

                                If myCommandInfo.NumOfArg = 1 Then

                                    If Not PanelClosed Then

                                        NG_Panel.GetInstance().TextBox4.Text = sValue

                                    End If
                                End If

                                cntr = cntr + 1

                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                Return SuccessfullyParsed

                            End If

                        Else
                            ' Without a comma the remainder cannot be split, so it is reported as
                            ' a missing first field even when text follows the colon.
                            Console.WriteLine("Data Field #1 is missing")
                            Return SuccessfullyParsed

                        End If
                    Else
                        Console.WriteLine("Command is not: NG,F")
                        Return SuccessfullyParsed
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SuccessfullyParsed

                End If


            ' Same two-field layout as the f case, with the NGR prefix and TextBox5 and TextBox6
            ' as targets.
            Case "r" 'Current Run File

                ExpectedFields = 2

                NextDelimiter = InStr(Reply, Delimiter)

                If NextDelimiter > 0 Then

                    sValue = Left$(Reply, NextDelimiter - 1)

                    If sValue = "NGR" Then

                        Dim RestOfMessage As String

                        RestOfMessage = Mid$(Reply, NextDelimiter + 1)

                        Delimiter = ","

                        NextDelimiter = InStr(RestOfMessage, Delimiter)

                        If NextDelimiter > 0 Then  'Then get 1st data field

                            sValue = Left$(RestOfMessage, NextDelimiter - 1)

                            If myCommandInfo.NumOfArg = 1 Then

                                If Not PanelClosed Then

                                    NG_Panel.GetInstance().TextBox5.Text = sValue

                                End If
                            End If

                            cntr = cntr + 1

                            sValue = Mid$(RestOfMessage, NextDelimiter + 1)

                            If Len(sValue) > 0 Then

                                If myCommandInfo.NumOfArg = 1 Then

                                    If Not PanelClosed Then

                                        NG_Panel.GetInstance().TextBox6.Text = sValue

                                    End If
                                End If

                                cntr = cntr + 1

                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                Return SuccessfullyParsed

                            End If

                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return SuccessfullyParsed

                        End If
                    Else
                        Console.WriteLine("Command is not: NG,R")
                        Return SuccessfullyParsed
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SuccessfullyParsed

                End If
        End Select

        ' Early exits have already returned False. Reaching here with cntr equal to ExpectedFields
        ' means every expected field was present.
        If cntr = ExpectedFields Then
            SuccessfullyParsed = True
        End If

        Return SuccessfullyParsed
    End Function

    ''' <summary>
    ''' Handles only the r form, a CR reply carrying a date field and a time field separated by a
    ''' comma, such as "CR:A,B". Any other argument letter skips the Select and returns True,
    ''' because both counters stay at zero.
    ''' </summary>
    Friend Function Process_C_Message(ByVal Reply As String) As Boolean
        Dim cntr As Integer
        Dim ExpectedFields As Integer
        Dim sValue As String
        Dim NextDelimiter As Integer
        Dim PanelClosed As Boolean
        Dim Delimiter As String
        Dim SuccessfullyParsed As Boolean = False


        Delimiter = ":" ' a Colon

        If DT_Panel.panelInstance Is Nothing Then
            PanelClosed = True
        Else
            PanelClosed = False
        End If
        Select Case myCommandInfo.Arguments(0)

            Case "r"

                ExpectedFields = 2

                NextDelimiter = InStr(Reply, Delimiter)

                If NextDelimiter > 0 Then

                    sValue = Left$(Reply, NextDelimiter - 1)

                    If sValue = "CR" Then

                        Dim RestOfMessage As String

                        RestOfMessage = Mid$(Reply, NextDelimiter + 1)

                        Delimiter = ","

                        NextDelimiter = InStr(RestOfMessage, Delimiter)

                        If NextDelimiter > 0 Then  'Then get 1st data field

                            sValue = Left$(RestOfMessage, NextDelimiter - 1)

                            ' Unlike the NG replies, the date and time are written whenever the DT
                            ' panel is open, with no test on the argument count.
                            If Not PanelClosed Then

                                DT_Panel.GetInstance().txtDate.Text = sValue

                            End If

                            cntr = cntr + 1

                            ' Text after the first comma, including any further commas, becomes
                            ' the time field.
                            sValue = Mid$(RestOfMessage, NextDelimiter + 1)

                            If Len(sValue) > 0 Then

                                If Not PanelClosed Then

                                    DT_Panel.GetInstance().txtTime.Text = sValue

                                End If

                                cntr = cntr + 1

                            Else
                                Console.WriteLine("Data Field #2 is missing")
                                Return SuccessfullyParsed

                            End If

                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return SuccessfullyParsed

                        End If
                    Else
                        Console.WriteLine("Command is not: C,R")
                        Return SuccessfullyParsed
                    End If
                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SuccessfullyParsed

                End If
        End Select

        ' True needs both counted fields, the date and the time.
        If cntr = ExpectedFields Then
            SuccessfullyParsed = True
        End If

        Return SuccessfullyParsed
    End Function

    ''' <summary>
    ''' Accepts a DE reply either when the command had no arguments or when its first argument is r,
    ''' and both branches parse the same way. A call whose first argument is not r skips parsing,
    ''' keeps cntr at zero and returns False, since ExpectedFields is 1.
    ''' </summary>
    Friend Function Process_DE_Message(ByVal Reply As String) As Boolean


        Dim cntr, ExpectedFields As Integer
        Dim temp_Bitnum As Integer
        Dim temp_Bitval As Integer
        Dim Bitmask As Integer
        Dim NextDelimiter As Integer
        Dim sValue, Data As String

        Dim PanelClosed As Boolean
        Dim Delimiter As String
        Dim SuccessfullyParsed As Boolean = False

        Dim a As Integer

        Delimiter = ":"

        ' The AER panel state is tested once. When it is Nothing the fourteen label updates are
        ' skipped, but the mask is still parsed and counted.
        If AER_Panel.panelInstance Is Nothing Then
            PanelClosed = True
        Else
            PanelClosed = False
        End If
        ExpectedFields = 1


        If myCommandInfo.NumOfArg = 0 Then
            NextDelimiter = InStr(Reply, Delimiter)


            If NextDelimiter > 0 Then


                sValue = Left$(Reply, NextDelimiter - 1)


                If sValue = "DE" Then  'Check that command is DE


                    Data = Mid$(Reply, NextDelimiter + 1)


                    ' An empty data field is rejected before the hex conversion is tried.
                    If Len(Data) > 0 Then
                        ' The data is read as hex, so "1F" gives 31. Text that is not hex, or
                        ' longer than 32 bits, returns False.
                        If Not Integer.TryParse(Data, Globalization.NumberStyles.HexNumber, Nothing, Bitmask) Then   'Parse data as hexadecimal
                            Console.WriteLine("Data Field #1 is not hex")
                            Return SuccessfullyParsed
                        End If

                        ' &HD is 13, so bits 0 to 13 drive the fourteen entries Ulabels(0) through
                        ' Ulabels(13), and any higher bits in the value are ignored.
                        For a = 0 To &HD

                            ' For a = 3, 1 << a is 8, and ANDed with a mask of &H0A it gives 8, so
                            ' label 3 shows a red X. For a = 2, 4 And &H0A is 0, so label 2 shows
                            ' a green O.
                            temp_Bitnum = 1 << a

                            temp_Bitval = temp_Bitnum And Bitmask

                            ' Because 1 << a stays positive for a up to 13, the > 0 test catches a
                            ' set bit even when the parsed mask is negative. For example,
                            ' "FFFFFFFF" parses to -1 and marks every label with an X.
                            If temp_Bitval > 0 Then
                                If Not PanelClosed Then
                                    AER_Panel.GetInstance().Ulabels(a).Text = "X"
                                    AER_Panel.GetInstance().Ulabels(a).ForeColor = Color.Red
                                End If
                            Else
                                If Not PanelClosed Then
                                    AER_Panel.GetInstance().Ulabels(a).Text = "O"
                                    AER_Panel.GetInstance().Ulabels(a).ForeColor = Color.Green
                                End If
                            End If
                        Next

                        ' One field is counted once the loop finishes, whether or not the panel
                        ' was open.
                        cntr = cntr + 1

                    Else
                        Console.WriteLine("Data Field #1 is missing")
                        Return SuccessfullyParsed

                    End If


                Else
                    Console.WriteLine("Command is not: DE")
                    Return SuccessfullyParsed
                End If


            Else
                Console.WriteLine("Delimiter ':' is missing")
                Return SuccessfullyParsed
            End If
        Else
            ' This branch repeats the parsing above for the r argument, so a change to the reply
            ' handling has to be made in both places.
            If myCommandInfo.Arguments(0) = "r" Then
                NextDelimiter = InStr(Reply, Delimiter)


                If NextDelimiter > 0 Then


                    sValue = Left$(Reply, NextDelimiter - 1)


                    If sValue = "DE" Then  'Check that command is DE


                        Data = Mid$(Reply, NextDelimiter + 1)


                        If Len(Data) > 0 Then
                            If Not Integer.TryParse(Data, Globalization.NumberStyles.HexNumber, Nothing, Bitmask) Then   'Parse data as hexadecimal
                                Console.WriteLine("Data Field #1 is not hex")
                                Return SuccessfullyParsed
                            End If

                            For a = 0 To &HD

                                temp_Bitnum = 1 << a

                                temp_Bitval = temp_Bitnum And Bitmask

                                If temp_Bitval > 0 Then
                                    If Not PanelClosed Then
                                        AER_Panel.GetInstance().Ulabels(a).Text = "X"
                                        AER_Panel.GetInstance().Ulabels(a).ForeColor = Color.Red
                                    End If
                                Else
                                    If Not PanelClosed Then
                                        AER_Panel.GetInstance().Ulabels(a).Text = "O"
                                        AER_Panel.GetInstance().Ulabels(a).ForeColor = Color.Green
                                    End If
                                End If
                            Next

                            cntr = cntr + 1

                        Else
                            Console.WriteLine("Data Field #1 is missing")
                            Return SuccessfullyParsed

                        End If


                    Else
                        Console.WriteLine("Command is not: DE")
                        Return SuccessfullyParsed
                    End If


                Else
                    Console.WriteLine("Delimiter ':' is missing")
                    Return SuccessfullyParsed
                End If
            End If
        End If
        If cntr = ExpectedFields Then
            SuccessfullyParsed = True
        End If
        Return SuccessfullyParsed
    End Function

    ''' <summary>
    ''' Parses a DM reply holding a hex mask and, for commands with no arguments, copies its low
    ''' fourteen bits into the chkMask checkboxes of the AER panel. Unlike DE, the reply is
    ''' validated for any argument count; only the display update depends on NumOfArg.
    ''' </summary>
    Friend Function Process_DM_Message(ByVal Reply As String) As Boolean


        Dim cntr, ExpectedFields As Integer
        Dim temp_Bitnum As Integer
        Dim temp_Bitval As Integer
        Dim Bitmask As Integer
        Dim NextDelimiter As Integer
        Dim sValue, Data As String

        Dim PanelClosed As Boolean
        Dim Delimiter As String
        Dim SuccessfullyParsed As Boolean = False

        Dim a As Integer

        Delimiter = ":"

        If AER_Panel.panelInstance Is Nothing Then
            PanelClosed = True
        Else
            PanelClosed = False
        End If
        ExpectedFields = 1


        NextDelimiter = InStr(Reply, Delimiter)


        If NextDelimiter > 0 Then


            sValue = Left$(Reply, NextDelimiter - 1)


            If sValue = "DM" Then  'Check that command is DM


                Data = Mid$(Reply, NextDelimiter + 1)


                If Len(Data) > 0 Then
                    ' The conversion runs before the NumOfArg test, so malformed hex returns False
                    ' even when the checkboxes would not be updated.
                    If Not Integer.TryParse(Data, Globalization.NumberStyles.HexNumber, Nothing, Bitmask) Then   'Parse data as hexadecimal
                        Console.WriteLine("Data Field #1 is not hex")
                        Return SuccessfullyParsed
                    End If

                    If myCommandInfo.NumOfArg = 0 Then
                        If Not PanelClosed Then
                            ' Every one of the fourteen boxes is set on each call, not only the
                            ' set bits. With "DM:5", chkMask(0) and chkMask(2) are checked and the
                            ' other twelve are cleared.
                            For a = 0 To &HD

                                temp_Bitnum = 1 << a

                                temp_Bitval = temp_Bitnum And Bitmask

                                If temp_Bitval > 0 Then
                                    AER_Panel.GetInstance().chkMask(a).Checked = True
                                Else
                                    AER_Panel.GetInstance().chkMask(a).Checked = False
                                End If
                            Next
                        End If


                    End If
                    ' Counted outside the NumOfArg test, so a well-formed reply returns True even
                    ' when no checkbox is touched.
                    cntr = cntr + 1

                Else
                    Console.WriteLine("Data Field #1 is missing")
                    Return SuccessfullyParsed

                End If


            Else
                Console.WriteLine("Command is not: DM")
                Return SuccessfullyParsed
            End If


        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return SuccessfullyParsed
        End If

        ' The count reaches 1 only after a successful hex conversion, so this test is True exactly
        ' when none of the early returns was taken.
        If cntr = ExpectedFields Then
            SuccessfullyParsed = True
        End If
        Return SuccessfullyParsed
    End Function

    ''' <summary>
    ''' Works like Process_DM_Message but for a DL reply. It writes the mask into the chkMask
    ''' checkboxes of the SEM panel and tests that panel's open state instead of the AER panel's.
    ''' </summary>
    Friend Function Process_DL_Message(ByVal Reply As String) As Boolean


        Dim cntr, ExpectedFields As Integer
        Dim temp_Bitnum As Integer
        Dim temp_Bitval As Integer
        Dim Bitmask As Integer
        Dim NextDelimiter As Integer
        Dim sValue, Data As String

        Dim PanelClosed As Boolean
        Dim Delimiter As String
        Dim SuccessfullyParsed As Boolean = False

        Dim a As Integer

        Delimiter = ":"

        If SEM_Panel.panelInstance Is Nothing Then
            PanelClosed = True
        Else
            PanelClosed = False
        End If
        ExpectedFields = 1


        NextDelimiter = InStr(Reply, Delimiter)


        If NextDelimiter > 0 Then


            sValue = Left$(Reply, NextDelimiter - 1)


            If sValue = "DL" Then  'Check that command is DL


                Data = Mid$(Reply, NextDelimiter + 1)


                If Len(Data) > 0 Then
                    ' Here too the hex conversion comes before the argument check, so malformed
                    ' data returns False regardless of NumOfArg.
                    If Not Integer.TryParse(Data, Globalization.NumberStyles.HexNumber, Nothing, Bitmask) Then   'Parse data as hexadecimal
                        Console.WriteLine("Data Field #1 is not hex")
                        Return SuccessfullyParsed
                    End If
                    If myCommandInfo.NumOfArg = 0 Then
                        If Not PanelClosed Then
                            ' Bits 0 to 13 map to chkMask(0) to chkMask(13). A mask of &H4001
                            ' checks only chkMask(0), because bit 14 lies beyond the loop and is
                            ' ignored.
                            For a = 0 To &HD

                                temp_Bitnum = 1 << a

                                temp_Bitval = temp_Bitnum And Bitmask

                                If temp_Bitval > 0 Then
                                    SEM_Panel.GetInstance().chkMask(a).Checked = True
                                Else
                                    SEM_Panel.GetInstance().chkMask(a).Checked = False
                                End If
                            Next
                        End If


                    End If
                    ' As in the DM handler, the field counts even when NumOfArg is not zero or the
                    ' SEM panel is closed and no checkbox changes.
                    cntr = cntr + 1

                Else
                    Console.WriteLine("Data Field #1 is missing")
                    Return SuccessfullyParsed

                End If


            Else
                Console.WriteLine("Command is not: DL")
                Return SuccessfullyParsed
            End If


        Else
            Console.WriteLine("Delimiter ':' is missing")
            Return SuccessfullyParsed
        End If

        If cntr = ExpectedFields Then
            SuccessfullyParsed = True
        End If
        Return SuccessfullyParsed
    End Function

End Class
