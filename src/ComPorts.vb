' Manages one serial link to slave devices: it finds port names, opens and closes the selected
' port, writes text, and reports everything through the UserInterfaceData event. Outgoing commands
' wait in a shared fixed-size queue. SendComandToTxQueue appends to it, ProcessTxQueue sends only
' the head asynchronously through WriteToComPort while ReadyToTransmit is set, and WriteCompleted
' echoes the sent frame and may shift the queue. Incoming text from DataReceived goes to the UI as
' it arrives. ProcessRxMessage strips the address prefix from a reply and dispatches on the
' command that GetTxCommandInfo last parsed into myCommandInfo. FindComPorts must run before
' OpenComPort, because it sets comPortExists.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class ComPorts
    ' ################################  Start Constants and global Variables Declaration.  ########################################
    Const ModuleName As String = "ComPorts"
    ''' <summary>
    ''' Capacity of TxQueue: SendComandToTxQueue refuses a command once this many are queued, so
    ''' only slots 0 to 19 of the 21-element array are filled.
    ''' </summary>
    Const MaxTxQueueLen As Integer = 20
    ''' <summary>
    ''' Upper bound of the PSP arrays, so each holds 17 entries (0 to 16).
    ''' </summary>
    Const MaxSteps As Integer = 16

    Friend Shared noComPortsMessage As String = "No COM ports found. Please attach a COM-port device."
    Friend Shared Rx_TimeOutComPortsMessage As String = "No responce from Slave device. Please check address or connection cable."

    Friend myDblArray() As Double = {0, 0.0166666, 1, 60, 1440, 0.0000166, 0.001, 0.06, 1.44, 0.0005886, _
        0.035315, 2.1189, 50.8536, 0.0044029, 0.264172, 15.8505, 380.412, 0.0036661, 0.2199691, 13.198301, 316.759232, 0.0000000166, _
        0.000001, 0.00006, 0.00144, 0.00010483, 0.0062898, 0.3773928, 9.0574286, 1}

    ''' <summary>
    ''' Shared, so every instance works on one set of device records; the upper bound 64 gives 65
    ''' slots.
    ''' </summary>
    Friend Shared allPiDevices(64) As DeviceProcessInfo
    Friend Shared allGiDevices(64) As DeviceGeneralInfo


    ''' <summary>
    ''' Holds pending commands without address prefix or carriage return. Slot 0 is always the next
    ''' one sent. The array object is also the lock that SendComandToTxQueue and ShiftTxQueue share.
    ''' </summary>
    Friend Shared TxQueue(MaxTxQueueLen) As String
    Friend Shared myPortNames() As String
    Friend Shared TxQueueHeadIndex As Integer = 0
    ''' <summary>
    ''' Number of queued commands and also the next free slot; it stays between 0 and MaxTxQueueLen.
    ''' </summary>
    Friend Shared TxQueueTailIndex As Integer = 0
    ''' <summary>
    ''' Set by FindComPorts; while it is False, OpenComPort opens nothing and returns False.
    ''' </summary>
    Friend Shared comPortExists As Boolean
    ''' <summary>
    ''' Filled from the queue head just before it is sent. ProcessRxMessage reads its Command to
    ''' choose a reply parser, so it must still describe the command the reply answers.
    ''' </summary>
    Friend Shared myCommandInfo As CommandInfo

    Friend Shared PSPsetPoint(MaxSteps) As String
    Friend Shared PSPtime(MaxSteps) As String
    Friend Shared PSPmask(MaxSteps) As Boolean

    Friend Shared EventCodeDesc() As String = {"CPU Temp. High", "High Flow Alarm", "Low Flow Alarm", "Range b/w High-Low", "Totalizer#1 > Limit", _
                                               "Totalizer#2 > Limit", "Opt. Pulse Output Queue", "Flow Over Limit", "Vcc Out Of Range", "SERIAL COMMUNICATION ERROR", _
                                               "EEPROM ACCESS ERROR", "POWER ON EVENT", "PASSWORD EVENT", "FATAL ERROR"}
    ''' <summary>
    ''' The single channel to the UI: the first argument names the action, the second carries text,
    ''' the third a colour. It is raised from the serial port's event thread and from thread-pool
    ''' callbacks, so handlers that touch controls must marshal to the UI thread.
    ''' </summary>
    Friend Shared Event UserInterfaceData As UserInterfaceDataEventHandler
    ''' <summary>
    ''' ProcessTxQueue starts this with BeginInvoke, so WriteToComPort runs on a thread-pool thread.
    ''' WriteCompleted later recovers it to call EndInvoke.
    ''' </summary>
    Friend WriteToComPortDelegate1 As WriteToComPortDelegate = New WriteToComPortDelegate(AddressOf WriteToComPort)
    ''' <summary>
    ''' Kept in fields so that OpenComPort can remove and re-add the same delegate instances,
    ''' leaving one subscription after every reopen.
    ''' </summary>
    Private SerialDataReceivedEventHandler1 As SerialDataReceivedEventHandler = New SerialDataReceivedEventHandler(AddressOf Me.DataReceived)
    Private SerialErrorReceivedEventHandler1 As SerialErrorReceivedEventHandler = New SerialErrorReceivedEventHandler(AddressOf Me.ErrorReceived)
    ''' <summary>
    ''' Text of the last write that returned normally; WriteCompleted appends it to TxCommand.
    ''' </summary>
    Dim WritenText As String
    ''' <summary>
    ''' Accumulates sent text that WriteCompleted scans for frames ending in a carriage return.
    ''' </summary>
    Private TxCommand As String = ""
    Dim m_RxString As String
    Dim m_ReadyToTransmit As Boolean
    Dim m_ParameterChanged As Boolean
    Dim m_PortChanged As Boolean
    Dim m_PortOpen As Boolean
    ''' <summary>
    ''' Both ports start as new, unopened SerialPort objects, so IsOpen can be read before any port
    ''' has been assigned.
    ''' </summary>
    Dim m_PreviousPort As New System.IO.Ports.SerialPort
    Dim m_ReceivedDataLength As Integer
    Dim m_SavedBitRate As Integer = 9600
    Dim m_SavedHandshake As Handshake = Handshake.None
    Dim m_SavedPortName As String = ""
    Dim m_SelectedPort As New System.IO.Ports.SerialPort
    Dim m_SavedInterface As Boolean = False
    Dim m_SavedTxRxMonitor As Boolean = False
    ' ################################  End Constants and global Variables Declaration.  ########################################

    ' ********************************************************************** Begin Property Procedures *************************************************** 
    Friend Property ReadyToTransmit() As Boolean
        Set(ByVal bRTT As Boolean)
            ' Gates ProcessTxQueue. It is cleared when a send starts and set again by
            ' WriteCompleted after a failed write.
            m_ReadyToTransmit = bRTT
        End Set
        Get
            Return m_ReadyToTransmit
        End Get
    End Property
    Friend Property SavedTxRxMonitor() As Boolean
        Set(ByVal bMon As Boolean)
            m_SavedTxRxMonitor = bMon
        End Set
        Get
            Return m_SavedTxRxMonitor
        End Get
    End Property
    Friend Property SavedInterface() As Boolean
        Set(ByVal bInt As Boolean)
            m_SavedInterface = bInt
        End Set
        Get
            Return m_SavedInterface
        End Get
    End Property
    Friend Property ParameterChanged() As Boolean
        Set(ByVal bSPC As Boolean)
            m_ParameterChanged = bSPC
        End Set
        Get
            Return m_ParameterChanged
        End Get
    End Property
    Friend Property PortChanged() As Boolean
        Set(ByVal bPC As Boolean)
            ' When True, OpenComPort and WriteToComPort try to open the port again even if it
            ' reports open. The exception handlers set it so the next write retries the open.
            m_PortChanged = bPC
        End Set
        Get
            Return m_PortChanged
        End Get
    End Property
    Friend Property PortOpen() As Boolean
        Set(ByVal bOpen As Boolean)
            m_PortOpen = bOpen
        End Set
        Get
            Return m_PortOpen
        End Get
    End Property

    Friend Property PreviousPort() As SerialPort
        Set(ByVal vNewValue As SerialPort)
            m_PreviousPort = vNewValue
        End Set
        Get
            Return m_PreviousPort
        End Get
    End Property

    Friend Property ReceivedDataLength() As Integer
        Set(ByVal iNewCount As Integer)
            ' A running count of characters read in DataReceived; nothing in this class resets it.
            m_ReceivedDataLength = iNewCount
        End Set
        Get
            Return m_ReceivedDataLength
        End Get
    End Property

    Friend Property SavedBitRate() As Integer
        Set(ByVal BitRate As Integer)
            m_SavedBitRate = BitRate
        End Set
        Get
            Return m_SavedBitRate
        End Get
    End Property
    Friend Property SavedHandshake() As Handshake
        Set(ByVal Hand As Handshake)
            m_SavedHandshake = Hand
        End Set
        Get
            Return m_SavedHandshake
        End Get
    End Property
    Friend Property SavedPortName() As String
        Set(ByVal Port As String)
            m_SavedPortName = Port
        End Set
        Get
            Return m_SavedPortName
        End Get
    End Property
    Friend Property SelectedPort() As System.IO.Ports.SerialPort
        Set(ByVal Port As System.IO.Ports.SerialPort)
            m_SelectedPort = Port
        End Set
        Get
            Return m_SelectedPort
        End Get
    End Property
    Friend Property RxString() As String
        Set(ByVal value As String)
            m_RxString = value
        End Set
        Get
            Return m_RxString
        End Get
    End Property
    ' ********************************************************************** End Property Procedures ***************************************************  


    ' ***************************************************  Close Com Port. Begin Method definition ********************************************************************
    Friend Sub CloseComPort(ByVal portToClose As SerialPort)
        Try
            ' The status line is cleared before the close is attempted, whether or not a close
            ' follows.
            RaiseEvent UserInterfaceData("DisplayStatus", "", Color.Black)
            ' A port that is Nothing or already closed is left alone, and no settings refresh is
            ' raised.
            If (Not IsNothing(portToClose)) Then
                If (portToClose.IsOpen) Then
                    portToClose.Close()
                    RaiseEvent UserInterfaceData("DisplayCurrentSettings", "", Color.Black)
                End If
            End If
        Catch ex As InvalidOperationException
            ' Each failure sets both flags, so the next WriteToComPort call goes back through
            ' OpenComPort.
            ParameterChanged = True
            PortChanged = True
            Call DisplayException(ModuleName, ex)
        Catch ex As UnauthorizedAccessException
            ParameterChanged = True
            PortChanged = True
            Call DisplayException(ModuleName, ex)
        Catch ex As System.IO.IOException
            ParameterChanged = True
            PortChanged = True
            Call DisplayException(ModuleName, ex)
        End Try
    End Sub
    ' ****************************************************  Close Com Port. End Method definition *********************************************************************** 

    Friend Sub DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)
        Dim str As String
        Try
            ' Reads the selected port, not the sender. ReadExisting returns whatever has arrived,
            ' which may be part of one reply or span several, so the text is passed on unframed.
            str = SelectedPort.ReadExisting()
            ' For example, if "12.5" arrives, the count grows by 4.
            ReceivedDataLength += str.Length
            RaiseEvent UserInterfaceData("AppendToReceiveCommandBufer", str, Color.Black)
            RaiseEvent UserInterfaceData("AppendToMonitorTextBox", str, Color.Black)
        Catch ex As Exception
            Call DisplayException(ModuleName, ex)
        End Try
    End Sub


    Private Sub DisplayException(ByVal moduleName As String, ByVal ex As Exception)
        ' Builds a status text such as "Exception: <message> Module: ComPorts. Method: <failing
        ' method name>", shown in red.
        Dim message As String = "Exception: " + ex.Message + " Module: " + moduleName + ". Method: " + ex.TargetSite.Name
        RaiseEvent UserInterfaceData("DisplayStatus", message, Color.Red)
    End Sub


    ''' <summary>
    ''' Only writes a line to the console. SerialError values not listed here print nothing, and
    ''' neither the queue nor ReadyToTransmit changes.
    ''' </summary>
    Private Sub ErrorReceived(ByVal sender As Object, ByVal e As SerialErrorReceivedEventArgs)
        Dim myevent As SerialError = e.EventType
        Select Case myevent
            Case SerialError.Frame
                Console.WriteLine("Framing error.")
            Case SerialError.Overrun
                Console.WriteLine("Character buffer overrun.")
            Case SerialError.RXOver
                Console.WriteLine("Input buffer overflow.")
            Case SerialError.RXParity
                Console.WriteLine("Parity error.")
            Case SerialError.TXFull
                Console.WriteLine("Output buffer full.")
        End Select
    End Sub


    Friend Shared Sub FindComPorts()
        ' Array.Sort compares the names as strings, so "COM10" sorts before "COM2".
        myPortNames = SerialPort.GetPortNames
        If (myPortNames.Length > 0) Then
            comPortExists = True
            Array.Sort(myPortNames)
        Else
            comPortExists = False
        End If
    End Sub


    Friend Function OpenComPort() As Boolean
        Dim success As Boolean = False
        Try
            If (comPortExists) Then
                ' The old port is released before the selected one is opened, so switching ports
                ' does not leave both open.
                If (PreviousPort.IsOpen) Then
                    CloseComPort(PreviousPort)
                End If
                ' Opens when the port is closed or a reopen is flagged. An already open port with
                ' PortChanged False leaves success False.
                If (Not SelectedPort.IsOpen Or PortChanged) Then
                    SelectedPort.Open()
                    If (SelectedPort.IsOpen) Then
                        ' A Write can block for up to 5000 ms before WriteToComPort catches the
                        ' TimeoutException.
                        SelectedPort.ReadTimeout = 5000
                        SelectedPort.WriteTimeout = 5000
                        ' Removing first keeps exactly one subscription per handler across
                        ' reopens. Removing a delegate that is not subscribed does nothing.
                        RemoveHandler SelectedPort.DataReceived, SerialDataReceivedEventHandler1
                        RemoveHandler SelectedPort.ErrorReceived, SerialErrorReceivedEventHandler1
                        AddHandler SelectedPort.DataReceived, SerialDataReceivedEventHandler1
                        AddHandler SelectedPort.ErrorReceived, SerialErrorReceivedEventHandler1
                        RaiseEvent UserInterfaceData("DisplayCurrentSettings", "", Color.Black)
                        RaiseEvent UserInterfaceData("DisplayStatus", "", Color.Black)
                        success = True
                        ' PortChanged is cleared only after an open that succeeded.
                        PortChanged = False
                    End If
                End If
            End If

        Catch ex As InvalidOperationException
            ParameterChanged = True
            PortChanged = True
            Call DisplayException(ModuleName, ex)
        Catch ex As UnauthorizedAccessException
            ParameterChanged = True
            PortChanged = True
            Call DisplayException(ModuleName, ex)
        Catch ex As System.IO.IOException
            ParameterChanged = True
            PortChanged = True
            Call DisplayException(ModuleName, ex)
        End Try

        Return success
    End Function


    ' **********************************  WriteCompleted() Start. ********************************************
    Friend Sub WriteCompleted(ByVal ar As IAsyncResult)
        ' Marks the start of an addressed frame, as built by ProcessTxQueue.
        Dim ch As String = "!"
        ' Runs on a thread-pool thread. EndInvoke returns WriteToComPort's Boolean and rethrows
        ' any exception that WriteToComPort did not catch.
        Dim del As WriteToComPortDelegate = CType(CType(ar, System.Runtime.Remoting.Messaging.AsyncResult).AsyncDelegate, WriteToComPortDelegate)
        Dim success As Boolean = del.EndInvoke(ar)

        If (success) Then
            ' Frames end with the carriage return (&HD) that ProcessTxQueue appends.
            TxCommand &= WritenText
            Dim iEOC As Integer
            Dim iStart As Integer
            Dim sTx As String
            Dim sAdr As String
            Do
                ' Trace for "!05,pi" followed by CR: iEOC is 7 and iStart is 1. Since sAdr "05" is
                ' not "00", sending stops and the head is shifted. sTx "!05,pi" is shown, and the
                ' next pass ends the loop.
                iEOC = InStr(TxCommand, Chr(&HD), CompareMethod.Binary)
                If (iEOC <> 0) Then
                    iStart = InStr(TxCommand, ch, CompareMethod.Binary)
                    ' A frame beginning "!00" leaves the queue head as it is. Any other address,
                    ' or a frame with no leading "!" as in RS232 mode, stops further sends and
                    ' removes the head of the queue.
                    If (iStart = 1) Then
                        sAdr = Mid(TxCommand, iStart + 1, 2)
                        If (sAdr <> "00") Then
                            ReadyToTransmit = False
                            If (TxQueueTailIndex > 0) Then ShiftTxQueue()
                        End If
                    Else
                        ReadyToTransmit = False
                        If (TxQueueTailIndex > 0) Then ShiftTxQueue()
                    End If

                    sTx = Microsoft.VisualBasic.Left(TxCommand, iEOC - 1)
                    TxCommand = Microsoft.VisualBasic.Mid(TxCommand, iEOC + 1)
                    RaiseEvent UserInterfaceData("DisplayTransmitedDataInTr", sTx, Color.Red)
                    ' Clearing TxCommand after each frame drops any text after the first carriage
                    ' return, so only one frame per write is echoed.
                    TxCommand = ""
                End If
            Loop While iEOC <> 0
            ' The status label is refreshed once per completed write.
            RaiseEvent UserInterfaceData("UpdateStatusLabel", "", Color.Black)
        Else
            ' A failed write leaves the head of the queue to be sent again.
            ReadyToTransmit = True
        End If
    End Sub
    ' **********************************  WriteCompleted() End. ********************************************

    Friend Function WriteToComPort(ByVal textToWrite As String) As Boolean
        Dim success As Boolean
        Try
            If (SelectedPort IsNot Nothing) Then
                ' Opens or reopens the port first, recording the outcome in PortOpen.
                If (Not SelectedPort.IsOpen Or PortChanged) Then
                    PortOpen = OpenComPort()
                End If
            End If
            If (SelectedPort.IsOpen) Then
                ' If this throws TimeoutException, success stays False, WriteCompleted sets
                ' ReadyToTransmit again, and the same head goes out on the next ProcessTxQueue.
                SelectedPort.Write(textToWrite)
                ' Set only after Write returns, so WriteCompleted echoes only text that went out.
                WritenText = textToWrite
                success = True
            End If
        Catch ex As TimeoutException
            Call DisplayException(ModuleName, ex)
        Catch ex As InvalidOperationException
            Call DisplayException(ModuleName, ex)
            ParameterChanged = True
            RaiseEvent UserInterfaceData("DisplayCurrentSettings", "", Color.Black)
        Catch ex As UnauthorizedAccessException
            Call DisplayException(ModuleName, ex)
            ' An access failure closes the port and refreshes the settings display as well as
            ' reporting the error.
            CloseComPort(SelectedPort)
            ParameterChanged = True
            RaiseEvent UserInterfaceData("DisplayCurrentSettings", "", Color.Black)
        End Try
        Return success
    End Function

    Friend Shared Function SendComandToTxQueue(ByVal textToWrite As String) As Boolean
        ' When the queue is full the command is dropped and False is returned. Callers must check
        ' the result if the command has to go out.
        ' WriteCompleted shifts the queue on a thread-pool thread, so both hold its lock.
        SyncLock TxQueue
            If (TxQueueTailIndex < MaxTxQueueLen) Then
                TxQueue(TxQueueTailIndex) = textToWrite
                TxQueueTailIndex = TxQueueTailIndex + 1
                SendComandToTxQueue = True
            Else
                Console.WriteLine("TxQueue is overloaded: " & CStr(TxQueueTailIndex))
                SendComandToTxQueue = False
            End If
        End SyncLock
    End Function

    ' *********************************************************** Process TxQueue for Broadcast OR Direct mode. Beginning of a Method definition ************************************************
    Friend Function GetTxCommandInfo(ByVal Command As String) As Boolean
        ' Splits on commas: the first field becomes Command and later fields fill Arguments. For
        ' "s,1,2", Command is "s", Arguments(0) is "1", Arguments(1) is "2", and NumOfArg is 2.
        ' For "pi", with no comma, Command is "pi" and NumOfArg is 0. For "s,1," the empty last
        ' field is skipped, giving NumOfArg 1. Empty input returns False and leaves Command as it
        ' was.
        Dim iDelim As Integer
        Dim iCounter As Integer
        Dim sDelim As String = ","
        Dim sHelp As String
        Dim raw As String
        ' A fresh five-slot array, indices 0 to 4, so arguments from the previous command do not
        ' carry over.
        myCommandInfo.Arguments = New String(4) {}
        raw = Command
        iCounter = 0
        Do
            iDelim = InStr(raw, sDelim, CompareMethod.Binary)
            If (iDelim > 0) Then
                sHelp = Microsoft.VisualBasic.Left(raw, iDelim - 1)
                raw = Microsoft.VisualBasic.Mid(raw, iDelim + 1)
                If (iCounter = 0) Then
                    myCommandInfo.Command = sHelp
                Else
                    myCommandInfo.Arguments(iCounter - 1) = sHelp
                End If
                iCounter = iCounter + 1
            Else
                If (Len(raw) > 0) And (iCounter > 0) Then
                    myCommandInfo.Arguments(iCounter - 1) = raw
                    iCounter = iCounter + 1
                End If
            End If
        Loop While iDelim <> 0
        If (iCounter > 0) Then
            myCommandInfo.NumOfArg = iCounter - 1
        End If
        If (iCounter > 0) Then
            GetTxCommandInfo = True
        Else
            If (Len(raw) > 0) Then
                GetTxCommandInfo = True
                myCommandInfo.Command = raw
                iCounter = 0
                myCommandInfo.NumOfArg = 0
            Else
                GetTxCommandInfo = False
            End If
        End If
        myCommandInfo.ValidationField = ""
    End Function

    Friend Function ProcessTxQueue() As Boolean
        Dim TxString As String = ""
        Dim result As IAsyncResult
        Dim tbTxIndex As String
        ProcessTxQueue = False
        If (TxQueueTailIndex > 0) Then
            If (ReadyToTransmit) Then
                ' Only the head of the queue is sent. It is removed later in WriteCompleted, and
                ' ReadyToTransmit, cleared here, keeps a second send from starting first.
                ReadyToTransmit = False
                ' Parsing the head here makes myCommandInfo describe the command whose reply
                ' ProcessRxMessage will handle.
                Call GetTxCommandInfo(TxQueue(0))
                ' In RS232 mode the bare command is sent. Otherwise it is prefixed "!<address>,",
                ' so head "pi" with address "05" becomes "!05,pi" followed by CR.
                If (Not MainForm.RS232) Then
                    If (MainForm.RunAllPIupdateActive And MainForm.AllPISPRequest) Then
                        ' During an all-PI set-point run, only an "s" command with exactly one
                        ' argument goes to the set-point address; other commands go to the current
                        ' address.
                        If (myCommandInfo.Command = "s" And myCommandInfo.NumOfArg = 1) Then
                            TxString = "!" & MainForm.strAllPI_SP_Address & ","
                        Else
                            TxString = "!" & MainForm.strCurrentAddress & ","
                        End If

                    ElseIf (MainForm.RunAllPIupdateActive And MainForm.AllPI_TM1_Request) Then
                        TxString = "!" & MainForm.strAllPI_TM1_Address & ","
                    ElseIf (MainForm.RunAllPIupdateActive And MainForm.AllPI_TM2_Request) Then
                        TxString = "!" & MainForm.strAllPI_TM2_Address & ","
                    ElseIf (MainForm.RunAllPIupdateActive And MainForm.AllPI_Alm_Request) Then
                        TxString = "!" & MainForm.strAllPI_Alm_Address & ","
                    Else
                        TxString = "!" & MainForm.strCurrentAddress & ","
                    End If
                End If

                TxString = TxString & TxQueue(0) & vbCr
                Dim dtime As DateTime = DateTime.Now
                ' The timestamp passed as async state is not read by WriteCompleted.
                tbTxIndex = dtime.ToString
                ' Returns at once without waiting; the write and WriteCompleted run on the thread
                ' pool.
                result = WriteToComPortDelegate1.BeginInvoke(TxString, AddressOf WriteCompleted, tbTxIndex)
                ' Form controls are set directly here, so this method must be called on the UI
                ' thread.
                MainForm.ToolStripStatus_TQ.BackColor = Color.Yellow

                ' Steps once per command sent. When the bar reaches its maximum, it is hidden and
                ' the menu and tool strips are enabled again.
                MainForm.ProgressBar1.PerformStep()
                If (MainForm.ProgressBar1.Value = MainForm.ProgressBar1.Maximum) Then
                    MainForm.ProgressBar1.Visible = False
                    MainForm.MenuStrip1.Enabled = True
                    MainForm.ToolStrip1.Enabled = True
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Moves slots 1 to 19 down by one, dropping slot 0. With tail 3 holding A, B, C, the queue
    ''' becomes B, C, C with tail 2. Slots at or past the tail are ignored. Callers check for a
    ''' non-empty queue before calling.
    ''' </summary>
    Friend Sub ShiftTxQueue()
        Dim i As Integer
        SyncLock TxQueue
            For i = 0 To (MaxTxQueueLen - 2)
                TxQueue(i) = TxQueue(i + 1)
            Next
            TxQueueTailIndex = TxQueueTailIndex - 1
        End SyncLock
    End Sub
    ' *********************************************************** Process TxQueue for Broadcast OR Direct mode. End of a Method definition ************************************************

    ' ********************************************************************* Rx message processing. Begin of the method definition ********************************************************************
    Friend Function ProcessRxMessage(ByVal ReplyString As String) As Boolean
        ProcessRxMessage = False
        Dim CharPos As Integer
        Dim ch As Char
        Dim rt As String
        Dim del As String = ","
        ' In addressed mode the reply must start with "!" and contain a comma, or False is
        ' returned. Only the text after the first comma is parsed, so "!05,123.4" yields "123.4".
        If (Not MainForm.RS232) Then
            ch = ReplyString(0)
            If (ch = "!"c) Then
                CharPos = InStr(ReplyString, del, CompareMethod.Binary)
                If (CharPos > 0) Then
                    rt = Microsoft.VisualBasic.Mid(ReplyString, CharPos + 1)
                Else
                    Return ProcessRxMessage
                End If
            Else
                Return ProcessRxMessage
            End If
        Else
            rt = ReplyString
        End If
        ' Dispatches on the last command sent. Only the "pi", "s" and "di" parsers set the result.
        ' The other parsers' outcomes are discarded, and a command with no case leaves the result
        ' False.
        If (Len(myCommandInfo.Command) > 0) Then
            Select Case myCommandInfo.Command
                Case "pi"
                    ProcessRxMessage = Process_PI_Message(rt)
                Case "s"
                    ProcessRxMessage = Process_S_Message(rt)
                Case "di"
                    ProcessRxMessage = Process_DI_Message(rt)
                Case "u"
                    Process_U_Message(rt)
                Case "mr"
                    Process_MR_Message(rt)
                Case "a"
                    Process_A_Message(rt)
                Case "t"
                    Process_T_Message(rt)
                Case "p"
                    Process_P_Message(rt)
                Case "o"
                    Process_O_Message(rt)
                Case "sc"
                    Process_SC_Message(rt)
                Case "c"
                    Process_C_Message(rt)
                Case "d"
                    Process_FD_Message(rt)
                Case "df"
                    Process_DF_Message(rt)
                Case "ps"
                    Process_PS_Message(rt)
                Case "fp"
                    Process_FP_Message(rt)
                Case "k"
                    Process_K_Message(rt)
                Case "og"
                    Process_OG_Message(rt)
                Case "l"
                    Process_L_Message(rt)
                Case "c"
                    Process_C_Message(rt)
                Case "de"
                    Process_DE_Message(rt)
                Case "dm"
                    Process_DM_Message(rt)
                Case "sl"
                    Process_SL_Message(rt)
                Case "dl"
                    Process_DL_Message(rt)
                Case "read"
                    Process_READ_Message(rt)
                Case "f"
                    Process_F_Message(rt)
                Case "ta"
                    Process_TA_Message(rt)
            End Select
        End If
    End Function

End Class
