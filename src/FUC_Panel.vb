' Settings panel that reads five device parameters by queuing serial commands, then writes back
' only the ones the user has changed. On Load it hides the method label, queues the reads and then
' sets SetUpCompleted. The Reset button queues the same reads again. The Execute button compares
' each control against the values cached in ComPorts.allGiDevices for MainForm.CurDevInd, queues a
' "df," or "mw," command for each difference, and resets MainForm.ProgressBar1 to span those
' commands.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FUC_Panel
    Public Shared panelInstance As FUC_Panel

    Friend SetUpCompleted As Boolean = False

    ''' <summary>
    ''' Creates the panel on the first call and returns that same object afterwards, unless the
    ''' public panelInstance field is reassigned directly.
    ''' </summary>
    Public Shared Function GetInstance() As FUC_Panel
        If panelInstance Is Nothing Then panelInstance = New FUC_Panel
        Return panelInstance
    End Function
    Sub New()
        InitializeComponent()
    End Sub

    Private Sub FUC_Panel_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Layout is suspended while the controls are adjusted and resumed before the reads are
        ' queued, so the panel is drawn before the serial commands go out.
        Me.SuspendLayout()

        GroupBox2.Name = "General Settings"

        InitializeUserControls()
        Me.ResumeLayout()
        Me.Update()
        UpdateParameters()
        ' Set only after the read commands are queued, so it stays False for the whole Load
        ' handler.
        SetUpCompleted = True
    End Sub

    Private Sub InitializeUserControls()

        MethodNameLabel.Text = ""
        MethodNameLabel.Visible = False
    End Sub

    Private Sub ResetValuesButton_Click(sender As System.Object, e As System.EventArgs) Handles ResetValuesButton.Click
        UpdateParameters()
    End Sub

    Private Sub UpdateParameters()

        ' The bar runs from 1 to 6 in steps of 1, giving five steps for the five commands queued
        ' below.
        MainForm.ProgressBar1.Visible = True
        MainForm.ProgressBar1.Minimum = 1
        MainForm.ProgressBar1.Maximum = 6
        MainForm.ProgressBar1.Value = 1
        MainForm.ProgressBar1.Step = 1
        ' The reads cover the mode first, then addresses 34, 130, 125 and 120, which the Execute
        ' handler writes as set point, user tag, other fluid name and mated serial number.
        ComPorts.SendComandToTxQueue("df")
        ComPorts.SendComandToTxQueue("mr,34")
        ComPorts.SendComandToTxQueue("mr,130")
        ComPorts.SendComandToTxQueue("mr,125")
        ComPorts.SendComandToTxQueue("mr,120")

    End Sub

    Private Sub ExececuteMethodButton_Click(sender As System.Object, e As System.EventArgs) Handles ExececuteMethodButton.Click
        Dim NumberOfParametersToBeWritten As Integer = 0
        Dim NewValue As String
        ' The first radio button selects mode "M" and any other choice selects "C"; a command is
        ' queued only when this differs from the cached DeviceFunction.
        If RadioButton1.Checked Then
            NewValue = "M"
        Else
            NewValue = "C"
        End If
        '======================================================================================= MODE
        If ComPorts.allGiDevices(MainForm.CurDevInd).DeviceFunction <> NewValue Then
            ComPorts.SendComandToTxQueue("df," & NewValue)
            ' In mode "M" the set point box is disabled, but its value is still compared and may
            ' be written below.
            If NewValue = "M" Then
                TextBox3P.Enabled = False
            Else
                TextBox3P.Enabled = True
            End If

            NumberOfParametersToBeWritten = NumberOfParametersToBeWritten + 1
        End If

        '======================================================================================= Set Point
        If Val(TextBox3P.Text) / 100 <> Val(ComPorts.allGiDevices(MainForm.CurDevInd).SavedSetPoint) Then
            ' The box holds percent and the device value is a fraction. For example, "12.5" gives
            ' Val 12.5, divided by 100 is 0.125, and the command is sent as "mw,34,0.125". The
            ' invariant culture keeps the decimal point as a dot.
            If Val(TextBox3P.Text) >= 0 And Val(TextBox3P.Text) < 150 Then
                NewValue = (Val(TextBox3P.Text) / 100).ToString(Globalization.CultureInfo.InvariantCulture)
                ComPorts.SendComandToTxQueue("mw,34," + NewValue)
                NumberOfParametersToBeWritten = NumberOfParametersToBeWritten + 1

            Else
                MessageBox.Show("Set Point Value is out of the range [0.0-150.0] %FS: " & TextBox3P.Text & vbCrLf & _
                                "Please correct settings and try again!")
            End If
        End If

        '======================================================================================= User Tag Name
        If TextBox2P.Text <> ComPorts.allGiDevices(MainForm.CurDevInd).UserTagName Then
            ' Text fields are sent exactly as typed whenever they differ from the cache, so an
            ' emptied box is also sent.
            ComPorts.SendComandToTxQueue("mw,130," + TextBox2P.Text)
            NumberOfParametersToBeWritten = NumberOfParametersToBeWritten + 1
        End If
        '======================================================================================== Other Fluid Name
        If TextBox3T.Text <> ComPorts.allGiDevices(MainForm.CurDevInd).Other_Fluid_Name Then
            ComPorts.SendComandToTxQueue("mw,125," + TextBox3T.Text)
            NumberOfParametersToBeWritten = NumberOfParametersToBeWritten + 1
        End If
        '======================================================================================== Mated Device Serial Number
        If TextBox2T.Text <> ComPorts.allGiDevices(MainForm.CurDevInd).MatedDeviceSerNumber Then
            ComPorts.SendComandToTxQueue("mw,120," + TextBox2T.Text)
            NumberOfParametersToBeWritten = NumberOfParametersToBeWritten + 1
        End If
        '===================================================================================================
        If NumberOfParametersToBeWritten > 0 Then
            MainForm.ProgressBar1.Visible = True
            MainForm.ProgressBar1.Minimum = 1
            ' The bar spans only the writes queued here, one step each as in the reads; it is left
            ' alone when nothing changed.
            MainForm.ProgressBar1.Maximum = NumberOfParametersToBeWritten + 1
            MainForm.ProgressBar1.Value = 1
            MainForm.ProgressBar1.Step = 1
        End If
    End Sub

    Private Sub TextBox2T_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2T.KeyPress

    End Sub

    Private Sub TextBox3T_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3T.KeyPress

    End Sub

    Private Sub TextBox1P_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs)

    End Sub

    Private Sub TextBox2P_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2P.KeyPress

    End Sub
    Private Sub TextBox3P_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3P.KeyPress
        ' Allows digits, backspace (8) and period (46). Any other key is suppressed by marking the
        ' event as handled.
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If Not IsNumeric(Chr(KeyAscii)) And KeyAscii <> 8 And KeyAscii <> 46 Then KeyAscii = 0
        If KeyAscii = 0 Then e.Handled = True
    End Sub

End Class
