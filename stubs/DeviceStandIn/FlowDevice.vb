''' <summary>
''' Stand-in for one flow meter or controller on the bus: it keeps the device's settings, changes
''' them on writes and answers each command in the form that the program's parsers read. A
''' controller's flow follows its set point, a meter's flow drifts on its own; the totalizers grow
''' with the flow over time and the alarm reading follows the limits.
''' </summary>
Public Class FlowDevice

    Public ReadOnly Address As String
    Private DeviceFunction As String = "C"
    Private FullScale As Double = 100.0
    Private Units As String = "litr/min"
    Private SetPoint As Double = 50.0
    Private MeterFlow As Double = 40.0
    Private AlarmMode As String = "E"
    Private HighLimit As Double = 80.0
    Private LowLimit As Double = 20.0
    Private AlarmDelay As String = "5"
    Private AlarmLatch As String = "1"
    Private AlarmReading As String = "N"
    Private ReadOnly TotalMode() As String = {"E", "E"}
    Private ReadOnly TotalValue() As Double = {0.0, 0.0}
    Private ReadOnly TotalLimit() As Double = {1000.0, 5000.0}
    Private TempAlarm() As String = {"E", "0", "60", "10", "0"}
    Private Linearizer As String = "D"
    Private ReadOnly Registers As New Dictionary(Of Integer, String)
    Private ReadOnly Events As New List(Of String)
    Private EventMask As String = "0000"
    Private EventLatch As String = "0000"
    Private ReadOnly Display() As String = {"S", "5", "128", "200", "000F"}
    Private ReadOnly Program As New Dictionary(Of String, String) From {{"m", "D"}, {"l", "D"}, {"c", "S"}, {"a", "0003"}}
    Private ReadOnly ProgramSteps(15) As String
    Private AnalogReads As Integer
    Private LastUpdate As DateTime = DateTime.Now
    Private ReadOnly Noise As New Random()

    Public Sub New(ByVal address As String)
        Me.Address = address
        Registers(1) = "TNX" & DateTime.Now.Year & "-SN-00" & address
        Registers(2) = "TNX-FC-100-" & address
        Registers(8) = "9600"
        Registers(26) = "1.0"
        Registers(27) = "60"
        Registers(28) = "0"
        Registers(70) = "0"
        Registers(80) = "0"
        Registers(120) = "NONE"
        Registers(125) = "Air"
        Registers(130) = "FIC-" & address
        ' The linearization table, 11 points of %FS (even addresses 118 down to 98) and the
        ' adjusted values beside them (odd addresses 119 down to 99), both as fractions.
        For row As Integer = 0 To 10
            Registers(118 - row * 2) = CStr(row / 10)
            Registers(119 - row * 2) = CStr(row / 10)
        Next
        For i As Integer = 0 To 15
            ProgramSteps(i) = CStr(i * 5) & ",60"
        Next
        ' The device has been switched on every morning of the last days, and now.
        For day As Integer = 3 To 1 Step -1
            LogEvent(11, DateTime.Today.AddDays(-day).AddHours(7))
        Next
        LogEvent(11, DateTime.Now)
    End Sub

    ''' <summary>
    ''' Answers one command, "cmd" or "cmd,arg,...", with the reply text (no address, no CR).
    ''' </summary>
    Public Function Answer(ByVal command As String) As String
        Dim args() As String = command.Split(","c)
        Dim value As String = ""
        UpdateProcess()
        If args.Length > 1 Then value = args(args.Length - 1)
        Select Case args(0)
            Case "pi"
                Return Fmt(Flow()) & "," & Fmt(TotalValue(0)) & "," & Fmt(TotalValue(1)) & "," & AlarmReading & "," & DiagnosticRegister()
            Case "f"
                Return Fmt(Flow() / FullScale * 100.0)
            Case "di"
                Return "DI:" & Fmt(FullScale) & "," & DeviceFunction & ",V,M,2.0,5"
            Case "s"
                If args.Length > 1 Then SetPoint = Val(value)
                Return "S:" & Fmt(SetPoint)
            Case "u"
                If args.Length > 1 Then Units = value
                Return "U:" & Units
            Case "df"
                If args.Length > 1 Then DeviceFunction = value
                Return "DF:" & DeviceFunction
            Case "a"
                Return AnswerAlarm(args, value)
            Case "t"
                Return AnswerTotalizer(args, value)
            Case "mr"
                Return ReadRegister(CInt(Val(args(1))))
            Case "mw"
                WriteRegister(CInt(Val(args(1))), Mid(command, Len(args(0)) + Len(args(1)) + 3))
                Return "MW:" & args(1)
            Case "ta"
                Return AnswerTempAlarm(args, value)
            Case "sl"
                Return AnswerEventsLog(args)
            Case "sc"
                If args.Length > 2 Then Linearizer = value
                Return "SCL:" & Linearizer
            Case "read"
                Return AnswerRead(CInt(Val(args(1))))
            Case "write"
                If args(1) = "4" Then AnalogReads = 0
                Return "W:" & args(1)
            Case "de"
                Return "DE:" & DiagnosticRegister()
            Case "dm"
                If args.Length > 1 Then EventMask = value
                Return "DM:" & EventMask
            Case "dl"
                If args.Length > 1 Then EventLatch = value
                Return "DL:" & EventLatch
            Case "l"
                Dim index As Integer = InStr("mtcbs", args(1)) - 1
                If args.Length > 2 Then Display(index) = value
                Return "L" & UCase(args(1)) & ":" & Display(index)
            Case "ps"
                Return AnswerProgram(args, value)
            Case "c"
                Return "CR:" & DateTime.Now.ToString("MM/dd/yy") & "," & DateTime.Now.ToString("HH:mm:ss")
            Case "p"
                Return "PO:D,0.0,1.0,50"
            Case "o"
                Return "DO:N,N"
            Case "d"
                Return "FDR:1.204"
            Case "fp"
                Return "FPR:G,0"
            Case "k"
                Return "KF:I,0,1.0"
            Case "og"
                Return "OG:D,1.0,1.0,0,0,0,28.96"
        End Select
        Return "?" & command
    End Function

    Private Function Fmt(ByVal number As Double) As String
        Return number.ToString("0.000", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Flow() As Double
        If DeviceFunction = "C" Then Return FullScale * SetPoint / 100.0
        Return MeterFlow
    End Function

    ''' <summary>
    ''' Adds the flow since the last command to the enabled totalizers, and sets the alarm reading
    ''' from the limits, logging each change into alarm and each totalizer passing its limit.
    ''' </summary>
    Private Sub UpdateProcess()
        Dim minutes As Double = (DateTime.Now - LastUpdate).TotalMinutes
        Dim percent As Double
        Dim reading As String = "N"
        LastUpdate = DateTime.Now
        MeterFlow = Math.Max(0.0, Math.Min(FullScale, MeterFlow + (Noise.NextDouble() - 0.5) * FullScale / 50.0))
        For i As Integer = 0 To 1
            If TotalMode(i) = "E" Then
                Dim before As Double = TotalValue(i)
                TotalValue(i) += Flow() * minutes
                If before < TotalLimit(i) And TotalValue(i) >= TotalLimit(i) Then LogEvent(4 + i, DateTime.Now)
            End If
        Next
        percent = Flow() / FullScale * 100.0
        If AlarmMode <> "E" Then
            reading = "D"
        ElseIf percent > HighLimit Then
            reading = "H"
        ElseIf percent < LowLimit Then
            reading = "L"
        End If
        If reading <> AlarmReading And (reading = "H" Or reading = "L") Then LogEvent(If(reading = "H", 1, 2), DateTime.Now)
        AlarmReading = reading
    End Sub

    Private Function DiagnosticRegister() As String
        Dim bits As Integer = 1 << 11
        If AlarmReading = "H" Then bits = bits Or (1 << 1)
        If AlarmReading = "L" Then bits = bits Or (1 << 2)
        If TotalValue(0) >= TotalLimit(0) Then bits = bits Or (1 << 4)
        If TotalValue(1) >= TotalLimit(1) Then bits = bits Or (1 << 5)
        Return bits.ToString("X4")
    End Function

    Private Sub LogEvent(ByVal code As Integer, ByVal time As DateTime)
        If Events.Count < 512 Then Events.Add(time.ToString("MM/dd/yy HH:mm:ss") & " EV:" & Events.Count & ":" & code)
    End Sub

    Private Function AnswerAlarm(ByVal args() As String, ByVal value As String) As String
        Select Case args(1)
            Case "s"
                Return "AS:" & AlarmMode & "," & Fmt(HighLimit) & "," & Fmt(LowLimit) & "," & AlarmDelay & "," & AlarmLatch
            Case "E", "D"
                AlarmMode = args(1)
                UpdateProcess()
                Return "A:" & AlarmMode
            Case "r"
                Return "AR:" & AlarmReading
        End Select
        Return "?a"
    End Function

    Private Function AnswerTotalizer(ByVal args() As String, ByVal value As String) As String
        Dim n As Integer = CInt(Val(args(1)))
        Dim i As Integer = n - 1
        Select Case args(2)
            Case "s"
                Return "T" & n & "S:" & TotalMode(i) & ",0,0.0," & Fmt(TotalLimit(i)) & ",030,0,060"
            Case "E", "D"
                TotalMode(i) = args(2)
                Return "T" & n & ":" & TotalMode(i)
            Case "r"
                Return "T" & n & "R:+" & Fmt(TotalValue(i))
            Case "z"
                TotalValue(i) = 0.0
                Return "T" & n & "Z"
        End Select
        Return "?t"
    End Function

    Private Function ReadRegister(ByVal address As Integer) As String
        Select Case address
            Case 34
                Return CStr(SetPoint / 100.0)
            Case 135
                Return Fmt(FullScale)
        End Select
        If Registers.ContainsKey(address) Then Return Registers(address)
        Return "0"
    End Function

    Private Sub WriteRegister(ByVal address As Integer, ByVal value As String)
        Select Case address
            Case 34
                SetPoint = Val(value) * 100.0
            Case 135
                FullScale = Val(value)
            Case Else
                Registers(address) = value
        End Select
    End Sub

    Private Function AnswerTempAlarm(ByVal args() As String, ByVal value As String) As String
        Select Case args(1)
            Case "s"
                Return "TAS:" & String.Join(",", TempAlarm)
            Case "E", "D"
                TempAlarm(0) = args(1)
                Return "TA:" & args(1)
            Case "l", "h", "a", "b"
                TempAlarm(InStr("lhab", args(1))) = value
                Return "TA" & UCase(args(1)) & ":" & value
            Case "r"
                Return "TAR:N"
        End Select
        Return "?ta"
    End Function

    Private Function AnswerEventsLog(ByVal args() As String) As String
        Dim index As Integer
        Select Case args(1)
            Case "s"
                Return "SLS:" & Events.Count & "," & Events.Count
            Case "r"
                index = CInt(Val(args(2)))
                If index >= 0 And index < Events.Count Then Return Events(index)
                Return "EMPTY"
            Case "m"
                Return "SLM:0000"
            Case "l"
                Return "SLL:E"
        End Select
        Return "?sl"
    End Function

    Private Function AnswerProgram(ByVal args() As String, ByVal value As String) As String
        Dim n As Integer
        If args(1) = "p" Then
            n = CInt(Val(args(2)))
            If args.Length > 3 Then ProgramSteps(n - 1) = args(3) & "," & value
            Return "PSP" & n.ToString("00") & ":" & ProgramSteps(n - 1)
        End If
        If args.Length > 2 Then Program(args(1)) = value
        Return "PS" & UCase(args(1)) & ":" & Program(args(1))
    End Function

    ''' <summary>
    ''' Register 0 is the analog input's converter reading, "ADC:channel,counts,volts". After
    ''' "write,4,..." starts a conditioning test, the first nine reads see the full-scale signal and
    ''' the later ones the zero signal, as the operator applies them when the program asks.
    ''' </summary>
    Private Function AnswerRead(ByVal register As Integer) As String
        Dim counts As Integer
        If register <> 0 Then Return "R" & register & ":0"
        AnalogReads += 1
        If AnalogReads <= 9 Then counts = 4000 + Noise.Next(-5, 6) Else counts = 100 + Noise.Next(-5, 6)
        Return "ADC:1," & counts & "," & Fmt(counts / 800.0)
    End Function
End Class
