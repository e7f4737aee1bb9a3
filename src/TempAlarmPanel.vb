' A user control for editing one device's temperature alarm settings, which it sends as "ta,..."
' text commands through SendComandToTxQueue. On load it hides the method label and queues "ta,s",
' and the reset button queues that command again. The execute button first validates both limit
' boxes with CheckLimits. It then compares each field with the record at
' allGiDevices(MainForm.CurDevInd) and queues commands for the values that differ. GetInstance
' hands out one shared panel, creating it on first use.
Imports System.Collections.ObjectModel

Public Class TempAlarmPanel : Inherits TaskPanelBase

    ''' <summary>
    ''' Set lazily by GetInstance. Because the field is Public, other code can also assign it, and
    ''' GetInstance returns whatever it holds.
    ''' </summary>
    Public Shared panelInstance As TempAlarmPanel
    Private searchResults As ReadOnlyCollection(Of String)
    Private directory As String
    Private recurse As Boolean
    Private wildCards As String()

    ''' <summary>
    ''' Becomes True only at the end of the Load handler, after "ta,s" has been queued, and nothing
    ''' here sets it back.
    ''' </summary>
    Friend SetUpCompleted As Boolean = False

    Public Shared Function GetInstance() As TempAlarmPanel
        If (panelInstance Is Nothing) Then
            panelInstance = New TempAlarmPanel()
        End If
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()

        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

    End Sub

    Private Sub TempAlarmPanel_Load(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles MyBase.Load
        ' Layout is suspended while the group title, button and label are changed, then resumed
        ' and repainted before the command is queued.
        Me.SuspendLayout()

        Me.GroupBox2.Text = "Temperature Alarm"
        Me.ExececuteMethodButton.Visible = True

        'Controls initialization when user control is loaded
        Call InitializeUserControls()
        Me.ResumeLayout()
        Me.Update()

        'Updating meter parameters
        Call UpdateParameters()
        SetUpCompleted = True

    End Sub
    Private Sub InitializeUserControls()
        Me.MethodNameLabel.Text = ""
        Me.MethodNameLabel.Visible = False
    End Sub

    Private Sub UpdateParameters()
        Call SendComandToTxQueue("ta,s")
    End Sub

    Private Sub txtAlarmHTL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlarmHTL.KeyPress

        ' Keeps digits plus backspace (8), '-' (45) and '.' (46). Any other key is zeroed and
        ' marked handled, so the box never receives it; typing "a" (97) is dropped this way.
        Dim KeyAscii As Integer = Asc(e.KeyChar)

        'Checking if the value can only have numeric characters
        If Not IsNumeric(Chr(KeyAscii)) And KeyAscii <> 8 And KeyAscii <> 45 And KeyAscii <> 46 Then
            KeyAscii = 0
        End If

        If KeyAscii = 0 Then
            e.Handled = True

        End If
    End Sub

    Private Sub txtAlarmLTL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlarmLTL.KeyPress

        ' Same filter as txtAlarmHTL_KeyPress, applied to the low limit box.
        Dim KeyAscii As Integer = Asc(e.KeyChar)

        'Checking if the value can only have numeric characters
        If Not IsNumeric(Chr(KeyAscii)) And KeyAscii <> 8 And KeyAscii <> 45 And KeyAscii <> 46 Then
            KeyAscii = 0
        End If

        If KeyAscii = 0 Then
            e.Handled = True

        End If
    End Sub

    Private Sub ExececuteMethodButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExececuteMethodButton.Click
        Dim ChangedHighVal As String
        Dim ChangedLowVal As String
        Dim ChangedStatus As String
        Dim IsInLimits As Boolean

        ' When CheckLimits fails it has already shown its own message, and no command is queued.
        IsInLimits = CheckLimits(txtAlarmHTL.Text, txtAlarmLTL.Text)
        If IsInLimits = True Then
            ' Only values that differ from the stored device value are queued; the mode, which the
            ' device record does not keep, is sent each time. Comparing through Val treats "25" and
            ' "25.0" as unchanged.
            If Val(txtAlarmHTL.Text) <> Val(allGiDevices(MainForm.CurDevInd).HighTempAlarmLimit) Then
                ChangedHighVal = txtAlarmHTL.Text
                Call SendComandToTxQueue("ta,h," & ChangedHighVal)
            End If

            If Val(txtAlarmLTL.Text) <> Val(allGiDevices(MainForm.CurDevInd).LowTempAlarmLimit) Then
                ChangedLowVal = txtAlarmLTL.Text
                Call SendComandToTxQueue("ta,l," & ChangedLowVal)
            End If

            If RadioButton1.Checked = True Then
                ChangedStatus = "E"
            Else
                ChangedStatus = "D"
            End If
            Call SendComandToTxQueue("ta," & ChangedStatus)

            ' Decimal spinner value against Val of the stored delay: a stored "5" and a spinner at
            ' 5 match, so nothing is sent.
            If NumericUpDown1.Value <> Val(allGiDevices(MainForm.CurDevInd).TempAlarmDelay) Then
                Call SendComandToTxQueue("ta,a," & NumericUpDown1.Value)
            End If

            ' The latch is sent as "1" or "0", reusing ChangedStatus after the mode command has
            ' gone out.
            If CheckBox3.Checked <> allGiDevices(MainForm.CurDevInd).TempAlarmLatch Then

                If CheckBox3.Checked = True Then
                    ChangedStatus = "1"
                Else
                    ChangedStatus = "0"
                End If
                Call SendComandToTxQueue("ta,b," & ChangedStatus)
            End If

        End If
    End Sub

    Private Sub ResetValuesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetValuesButton.Click
        Call UpdateParameters()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: each value at most 260, then each at least -20.1, then low
    ''' below high. The first failure shows one message and returns False. Val reads only the
    ''' leading number, so "30x" counts as 30 and an empty box as 0.
    ''' </summary>
    Private Function CheckLimits(ByVal HiLimit As String, ByVal LowLimit As String) As Boolean
        Dim IsInLimits As Boolean = True
        Dim HVal As Double
        Dim LVal As Double

        HVal = Val(HiLimit)
        LVal = Val(LowLimit)

        If HVal > 260 Or LVal > 260 Then
            MessageBox.Show("Temperature Alarm Limits Values more than 260 deg C: " & HiLimit & "   " & LowLimit & vbCrLf & "Please correct settings and try again!")
            IsInLimits = False
            Return IsInLimits
        End If

        If HVal < -20.1 Or LVal < -20.1 Then
            MessageBox.Show("Temperature Alarm Limits Values less than -20.1 deg C: " & HiLimit & "   " & LowLimit & vbCrLf & "Please correct settings and try again!")
            IsInLimits = False
            Return IsInLimits
        End If

        ' Equal limits are rejected too. For example, high "25" and low "30" pass both range
        ' checks, then stop here because 30 >= 25.
        If LVal >= HVal Then
            MessageBox.Show("Value of the High Alarm Limit has to be more than Values of the Low Alarm Limit: " & HiLimit & "   " & LowLimit & vbCrLf & "Please correct settings and try again!")
            IsInLimits = False
            Return IsInLimits
        End If

        Return IsInLimits

    End Function
End Class
