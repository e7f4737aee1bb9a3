' Builds a settings dialog for the current device: a tree of setting categories on the left and,
' on the right, the panel for the category the user selects. Each time the form becomes visible
' its title is set and the tree is built from scratch. Cancel hides the form and empties the tree,
' so the next showing starts clean. Selecting a node swaps its panel into the right pane, and
' closing the form takes the shown panel out first.
Imports System.Windows.Forms

Public Class MeterSettingsDialog

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Hide()
        ' The form is hidden rather than closed, so the instance and its panels stay alive for the
        ' next showing, which builds the tree again.
        TreeView1.Nodes.Clear()

    End Sub

    Private Sub MeterSettingsDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The panels live on for the next dialog, so the one shown is taken out before the form
        ' disposes its controls.
        SplitContainer1.Panel2.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Although named as a Load handler, this runs on VisibleChanged, so it fires on every show and
    ''' also on every hide, including the hide done by Cancel; the Visible check keeps a hide from
    ''' rebuilding the tree.
    ''' </summary>
    Private Sub MeterSettingsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub

        ' The + binds tighter than &, so the zero-based index is incremented before joining; index
        ' 0 shows as "Device Number: 1".
        Me.Text = "TIO Settings: Device Number: " & MainForm.CurDevInd + 1 & _
                  "    RS-485 Address: " & MainForm.strCurrentAddress
        ' The tree is added to, not replaced, so this relies on Cancel having cleared the nodes;
        ' otherwise a second "Device Parameters" root would appear.
        InitializeTreeView()
        ' Nodes(0) is the single root, so this shows its first level of categories at once.
        TreeView1.Nodes(0).Expand()
    End Sub

    Private Sub InitializeTreeView()

        ' Suspends repainting while the nodes are added, and EndUpdate draws the tree once.
        TreeView1.BeginUpdate()

        TreeView1.Nodes.Add("Device Parameters")
        TreeView1.Nodes(0).Nodes.Add("General Info")
        TreeView1.Nodes(0).Nodes.Add("Measuring Units & K-Factors")
        TreeView1.Nodes(0).Nodes.Add("Flow Alarm")
        TreeView1.Nodes(0).Nodes.Add("Totalizers & PO")
        ' Nodes(3) is "Totalizers & PO", the fourth child added; these indexes depend on the order
        ' of the Add calls above.
        TreeView1.Nodes(0).Nodes(3).Nodes.Add("Totalizer #1")
        TreeView1.Nodes(0).Nodes(3).Nodes.Add("Totalizer #2")
        TreeView1.Nodes(0).Nodes(3).Nodes.Add("Pulse Output")
        TreeView1.Nodes(0).Nodes.Add("Digital Outputs")
        TreeView1.Nodes(0).Nodes.Add("Signal Conditioner")
        TreeView1.Nodes(0).Nodes.Add("Calibration Parameters")
        TreeView1.Nodes(0).Nodes.Add("General Settings")
        TreeView1.Nodes(0).Nodes.Add("Diagnostic")
        ' Nodes(8) is "Diagnostic": counting children from 0 (General Info) it is the ninth added,
        ' so inserting a category earlier would shift this index.
        TreeView1.Nodes(0).Nodes(8).Nodes.Add("System Events Register")
        TreeView1.Nodes(0).Nodes(8).Nodes.Add("System Events Latch Register")
        TreeView1.Nodes(0).Nodes.Add("Local Display")
        TreeView1.Nodes(0).Nodes.Add("Program Set Point")
        TreeView1.Nodes(0).Nodes.Add("Temperature Alarm")

        TreeView1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Dispatch is by exact node text, so each string must match InitializeTreeView. Group nodes
    ''' such as "Device Parameters", "Totalizers &amp; PO" and "Diagnostic" match no branch and
    ''' leave the current panel in place. Each branch clears the pane before adding, so only one
    ''' panel is shown at a time.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        Dim strText As String = e.Node.Text

        If strText = "General Info" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(CopyFilePanel.GetInstance())

        ElseIf strText = "Measuring Units & K-Factors" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(FindDirectoriesPanel.GetInstance())

        ElseIf strText = "Flow Alarm" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(FlowAlarmPanel.GetInstance())

        ElseIf strText = "Totalizer #1" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(Total1Panel.GetInstance())

        ElseIf strText = "Totalizer #2" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(Total2Panel.GetInstance())

        ElseIf strText = "Pulse Output" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(PulseOutput.GetInstance())

        ElseIf strText = "Digital Outputs" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(OptOutPanel.GetInstance())

        ElseIf strText = "Signal Conditioner" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(PWM_DSP_Panel.GetInstance())

        ElseIf strText = "Calibration Parameters" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(CalibrationPanel.GetInstance())

        ElseIf strText = "General Settings" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(FUC_Panel.GetInstance())

        ElseIf strText = "System Events Register" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(AER_Panel.GetInstance())

        ElseIf strText = "System Events Latch Register" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(SEM_Panel.GetInstance())

        ElseIf strText = "Local Display" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(LCD_Panel.GetInstance())

        ElseIf strText = "Program Set Point" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(DataLog_Panel.GetInstance())

        ElseIf strText = "Temperature Alarm" Then
            SplitContainer1.Panel2.Controls.Clear()
            SplitContainer1.Panel2.Controls.Add(TempAlarmPanel.GetInstance())

        End If

    End Sub

End Class
