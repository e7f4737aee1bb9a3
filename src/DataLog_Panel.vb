''' <summary>
''' Program Set Point: the program's mode, loop, run state, the sixteen set points with their
''' times and the mask of the steps used, read from the "ps" commands.
''' </summary>
Public Class DataLog_Panel : Inherits TaskPanelBase

    ''' <summary>
    ''' Shared panel built on the first GetInstance call and returned by each later one.
    ''' </summary>
    Public Shared panelInstance As DataLog_Panel
    Friend RadioButton1 As New RadioButton
    Friend RadioButton2 As New RadioButton
    Friend RadioButton3 As New RadioButton
    Friend RadioButton4 As New RadioButton
    Friend CheckBox1 As New CheckBox
    ''' <summary>
    ''' Each array has bounds 0 to 15, so it holds sixteen entries; step n uses index n − 1, and the
    ''' constructor fills every slot.
    ''' </summary>
    Friend SPText(15) As TextBox
    Friend TimeText(15) As TextBox
    Friend chkMask(15) As CheckBox

    Public Shared Function GetInstance() As DataLog_Panel
        If (panelInstance Is Nothing) Then panelInstance = New DataLog_Panel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Dim modePanel As New Panel
        Dim loopPanel As New Panel
        Me.DescriptionTextBox.Text = "Reads the program set point: each step's set point, its time in seconds and whether it is used."
        Me.GroupBox2.Text = "Program Set Point"
        Me.ExececuteMethodButton.Visible = False
        For Each button As RadioButton In New RadioButton() {RadioButton1, RadioButton2, RadioButton3, RadioButton4}
            button.AutoSize = True
        Next
        RadioButton1.Text = "Enabled"
        RadioButton2.Text = "Disabled"
        RadioButton2.Left = 90
        modePanel.Size = New Size(200, 22)
        ' Each pair sits in its own panel because Windows Forms makes radio buttons in one
        ' container exclusive, so Enabled/Disabled and Once/Loop switch independently.
        modePanel.Controls.AddRange(New Control() {RadioButton1, RadioButton2})
        RadioButton3.Text = "Once"
        RadioButton4.Text = "Loop"
        RadioButton4.Left = 90
        loopPanel.Size = New Size(200, 22)
        loopPanel.Controls.AddRange(New Control() {RadioButton3, RadioButton4})
        CheckBox1.Text = "Running"
        AddRow("Mode:", modePanel)
        AddRow("Run:", loopPanel)
        AddRow("", CheckBox1)
        For i As Integer = 0 To 15
            SPText(i) = New TextBox
            TimeText(i) = New TextBox
            chkMask(i) = New CheckBox
            SPText(i).Width = 70
            AddRow("Set Point / Time #" & (i + 1) & ":", SPText(i))
            ' This reads SPText(i)'s bounds after AddRow has placed it: with the set point box at
            ' left 10, the time box starts at 86 and the mask box at 162, all on the same top.
            TimeText(i).Bounds = New Rectangle(SPText(i).Right + 6, SPText(i).Top, 70, SPText(i).Height)
            chkMask(i).Location = New Point(TimeText(i).Right + 6, SPText(i).Top)
            ' AddRow took only the set point box, so the time and mask controls join GroupBox2
            ' directly.
            GroupBox2.Controls.Add(TimeText(i))
            GroupBox2.Controls.Add(chkMask(i))
        Next
        ' Four program reads come first, then ps,p,1 to ps,p,16, so ReadCommands holds 20 commands
        ' and the step numbers match the row labels.
        Dim reads As New List(Of String)({"ps,m", "ps,l", "ps,c", "ps,a"})
        For i As Integer = 1 To 16
            reads.Add("ps,p," & i)
        Next
        ReadCommands = reads.ToArray()
    End Sub
End Class
