Imports System.Diagnostics
Imports System.IO
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as a user runs it: the application starts MainForm on a UI thread of its own,
''' and the device stand-in of stubs/ answers at addresses 01, 02 and 05 on a socat pty pair whose
''' program end is linked where FindComPorts finds it. The tests act on the UI thread through Ui
''' and wait for the stand-in's replies with WaitFor.
''' </summary>
Public Class Bench
    Implements IDisposable

    Public Const PortName As String = "/dev/ttyUSB7"
    Public ReadOnly DeviceEnd As String = Path.Combine(Path.GetTempPath(), "talvonex-test-device-" & Process.GetCurrentProcess().Id)
    Public Form As MainForm
    Private ReadOnly Children As New List(Of Process)

    Public Sub New()
        Dim testDir As String = Path.GetDirectoryName(New Uri(GetType(Bench).Assembly.CodeBase).LocalPath)
        Dim configuration As String = New DirectoryInfo(testDir).Parent.Name
        Dim standIn As String = Path.GetFullPath(Path.Combine(testDir, "..", "..", "..", "..", "..", "stubs", "DeviceStandIn", "bin", configuration, "net48", "DeviceStandIn.exe"))
        Start("socat", "pty,raw,echo=0,link=" & PortName & " pty,raw,echo=0,link=" & DeviceEnd)
        WaitUntil(Function() File.Exists(PortName) And File.Exists(DeviceEnd), "the socat pty pair")
        Start("mono", """" & standIn & """ " & DeviceEnd & " 01 02 05")
        Thread.Sleep(1000)
        If Children(1).HasExited Then Throw New InvalidOperationException("The device stand-in ended: " & Children(1).StandardError.ReadToEnd())
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     Call New TalvoNex.My.MyApplication().Run(New String() {})
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        WaitUntil(Function() failure IsNot Nothing Or Application.OpenForms.OfType(Of MainForm)().Any(Function(f) f.IsHandleCreated And f.Visible), "the main window")
        If failure IsNot Nothing Then Throw failure
        Form = Application.OpenForms.OfType(Of MainForm)().First()
    End Sub

    Private Sub Start(ByVal program As String, ByVal arguments As String)
        Dim info As New ProcessStartInfo(program, arguments)
        info.UseShellExecute = False
        info.RedirectStandardError = True
        info.EnvironmentVariables.Remove("LD_PRELOAD")
        Children.Add(Process.Start(info))
    End Sub

    Private Shared Sub WaitUntil(ByVal condition As Func(Of Boolean), ByVal what As String, Optional ByVal seconds As Integer = 30)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then Throw New TimeoutException("Waited in vain for " & what)
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Runs an action on the UI thread and waits for it.
    ''' </summary>
    Public Sub Ui(ByVal action As Action)
        Form.Invoke(action)
    End Sub

    Public Function Ui(Of T)(ByVal func As Func(Of T)) As T
        Return DirectCast(Form.Invoke(func), T)
    End Function

    ''' <summary>
    ''' Starts an action on the UI thread without waiting, for one that opens a modal box.
    ''' </summary>
    Public Sub Post(ByVal action As Action)
        Form.BeginInvoke(action)
    End Sub

    ''' <summary>
    ''' Waits while the program runs, until the condition, checked on the UI thread, holds.
    ''' </summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal what As String, Optional ByVal seconds As Integer = 20)
        Try
            WaitUntil(Function() Ui(condition), what, seconds)
        Catch ex As TimeoutException
            Dim traffic As String = Ui(Function() Form.txtMonitor.Text)
            Throw New TimeoutException(ex.Message & "; the line's last traffic: " & Right(traffic, 400), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Waits for a modal box (a message box or an input box), types the answer into its text box
    ''' if it has one, closes it with the result and returns its message, or its caption.
    ''' </summary>
    Public Function AnswerBox(ByVal result As DialogResult, Optional ByVal answer As String = Nothing) As String
        Dim box As Form = Nothing
        WaitFor(Function()
                    box = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                    Return box IsNot Nothing
                End Function, "a modal box")
        Return Ui(Function()
                      Dim message As Reflection.FieldInfo = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                      Dim caption As String = If(message Is Nothing, box.Text, CStr(message.GetValue(box)))
                      Dim input As TextBox = box.Controls.OfType(Of TextBox)().FirstOrDefault()
                      If input IsNot Nothing And answer IsNot Nothing Then input.Text = answer
                      box.DialogResult = result
                      Return caption
                  End Function)
    End Function

    ''' <summary>
    ''' Runs a test's steps while the program's culture writes numbers with a decimal comma.
    ''' </summary>
    Public Sub InCommaCulture(ByVal steps As Action)
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            steps()
        Finally
            Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens the stand-in's port as a user does, by choosing it, unless it is open.
    ''' </summary>
    Public Sub Connect()
        Ui(Sub()
               Form.StopToolStripMenuItem.PerformClick()
               Form.RS232ToolStripMenuItem.Checked = False
               If Form.cmbPort.Text <> PortName Then Form.cmbPort.SelectedItem = PortName
           End Sub)
        WaitFor(Function() ComPorts.TxQueueTailIndex = 0 And Form.UserPort1.ReadyToTransmit, "an empty transmit queue")
    End Sub

    ''' <summary>
    ''' Reads the device with the given number as the current device, as the "Read Current Device"
    ''' menu item does, and waits until it is polled.
    ''' </summary>
    Public Sub ReadCurrent(ByVal deviceNumber As Integer)
        Connect()
        Ui(Sub()
               Form.cmbDevNum.SelectedItem = CStr(deviceNumber)
               Form.ReadCurrentToolStripMenuItem.PerformClick()
           End Sub)
        WaitFor(Function() Form.tmrPIRead.Enabled And Not Form.SyncCurrentActive, "the current device's sync")
    End Sub

    ''' <summary>
    ''' Reads all devices on the bus unless the all-devices table is already polled.
    ''' </summary>
    Public Sub ReadAll()
        If Ui(Function() Form.RunAllPIupdateActive And Not Form.MixtureActive) Then Exit Sub
        Connect()
        Ui(Sub() Form.ReadAllToolStripMenuItem.PerformClick())
        WaitFor(Function() Form.RunAllPIupdateActive, "the scan of the bus", 180)
    End Sub

    ''' <summary>
    ''' Opens the device settings dialog from the menu, if it is not open, and selects the node.
    ''' </summary>
    Public Sub ShowSettingsNode(ByVal nodeText As String)
        Ui(Sub()
               If Not Application.OpenForms.OfType(Of MeterSettingsDialog)().Any() Then Form.DeviceSettingsToolStripMenuItem.PerformClick()
               Dim dialog As MeterSettingsDialog = Application.OpenForms.OfType(Of MeterSettingsDialog)().First()
               dialog.TreeView1.SelectedNode = FindNode(dialog.TreeView1.Nodes, nodeText)
           End Sub)
    End Sub

    Private Shared Function FindNode(ByVal nodes As TreeNodeCollection, ByVal nodeText As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = nodeText Then Return node
            Dim child As TreeNode = FindNode(node.Nodes, nodeText)
            If child IsNot Nothing Then Return child
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The panel shown in the device settings dialog.
    ''' </summary>
    Public Function ShownPanel() As Control
        Return Ui(Function() Application.OpenForms.OfType(Of MeterSettingsDialog)().First().SplitContainer1.Panel2.Controls(0))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Ui(Sub() Form.Close())
        Catch ex As Exception
        End Try
        For Each child As Process In Children
            If Not child.HasExited Then child.Kill()
        Next
    End Sub
End Class

''' <summary>
''' The tests of the program: they share the one running program and its stand-in.
''' </summary>
Public MustInherit Class ProgramTests
    Protected ReadOnly Bench As Bench
    Protected ReadOnly Form As MainForm

    Protected Sub New(ByVal bench As Bench)
        Me.Bench = bench
        Form = bench.Form
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of Bench)
End Class
