' Stand-in for the devices on the serial bus of TalvoNex (see the summary below).
Imports System.IO
Imports System.Text

''' <summary>
''' Stand-in for the devices on the serial bus. It serves one serial line, the device end of a
''' socat pty pair, as a bus of FlowDevice stand-ins at the addresses given on the command line:
''' "!AA,cmd[,args]" + CR is answered "!AA,reply" + CR by the device at address AA ("!00" is a
''' broadcast and gets no answer); a command without "!" (RS-232 mode) is answered bare by the
''' first device.
''' Usage: DeviceStandIn.exe LINE ADDRESS [ADDRESS ...]
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim bus As New Dictionary(Of String, FlowDevice)
        Dim first As FlowDevice = Nothing
        If args.Length < 2 Then
            Console.Error.WriteLine("Usage: DeviceStandIn.exe LINE ADDRESS [ADDRESS ...]")
            Return 2
        End If
        For Each address As String In args.Skip(1)
            Dim device As New FlowDevice(CInt(address).ToString("00"))
            bus(device.Address) = device
            If first Is Nothing Then first = device
        Next
        Using line As New FileStream(args(0), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Dim received As New StringBuilder
            Dim buffer(255) As Byte
            Do
                Dim count As Integer = line.Read(buffer, 0, buffer.Length)
                If count = 0 Then Exit Do
                received.Append(Encoding.ASCII.GetString(buffer, 0, count))
                Dim iEOC As Integer = received.ToString().IndexOf(vbCr)
                Do While iEOC >= 0
                    Dim reply As String = AnswerLine(bus, first, received.ToString(0, iEOC))
                    received.Remove(0, iEOC + 1)
                    If reply IsNot Nothing Then
                        Dim bytes() As Byte = Encoding.ASCII.GetBytes(reply & vbCr)
                        line.Write(bytes, 0, bytes.Length)
                        line.Flush()
                    End If
                    iEOC = received.ToString().IndexOf(vbCr)
                Loop
            Loop
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' The reply to one received line, or Nothing when no device of the bus is addressed.
    ''' </summary>
    Function AnswerLine(ByVal bus As Dictionary(Of String, FlowDevice), ByVal first As FlowDevice, ByVal received As String) As String
        Dim text As String = received.Trim(vbLf(0), " "c)
        If text.Length = 0 Then Return Nothing
        If Not text.StartsWith("!") Then Return first.Answer(text)
        If text.Length < 5 OrElse text(3) <> ","c OrElse Not bus.ContainsKey(text.Substring(1, 2)) Then Return Nothing
        Console.WriteLine(text)
        Return "!" & text.Substring(1, 2) & "," & bus(text.Substring(1, 2)).Answer(text.Substring(4))
    End Function
End Module
