' Builds and drives the single-device row of the device table on the main form, and starts gas
' mixture mode across several devices. InitializeTableLayoutCurrent fills row 0 of an eight-column
' TableLayoutPanel from the device at CurDevInd. It reads configuration from ComPorts.allGiDevices
' and readings from ComPorts.allPiDevices, and wires the row's on/off buttons to handlers that
' queue toggle commands through ComPorts.SendComandToTxQueue. The _All_Click handlers serve a
' multi-row table instead: they derive the row from the focused control's TabIndex, map it to a
' device through AllPIDevIndexes, and leave the request in the AllPI_* fields for other code
' rather than sending it. The gas mixture menu item opens the port if needed, clears
' AllPIDevIndexes and then calls SyncAllActiveDev.
Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Port object used by the gas mixture handler; its PortOpen holds whatever OpenComPort
    ''' returned.
    ''' </summary>
    Public UserPort1 As ComPorts
    ''' <summary>
    ''' Index into ComPorts.allGiDevices of the device each pending all-devices request targets
    ''' (totalizer 1, totalizer 2, alarm), taken from AllPIDevIndexes by the _All_Click handlers.
    ''' </summary>
    Friend AllPI_TM1_Index, AllPI_TM2_Index, AllPI_Alm_Index As Integer
    ''' <summary>
    ''' Requested mode, "E" or "D", always the opposite of the clicked button's current text.
    ''' </summary>
    Friend AllPI_TM1_Value, AllPI_TM2_Value, AllPI_Alm_Value As String
    ''' <summary>
    ''' RS485Address of the target device, copied when the button is clicked.
    ''' </summary>
    Public strAllPI_TM1_Address, strAllPI_TM2_Address, strAllPI_Alm_Address As String
    ''' <summary>
    ''' Raised by each _All_Click handler only after the other AllPI fields of its group are filled;
    ''' nothing in this code clears them.
    ''' </summary>
    Friend AllPI_TM1_Request, AllPI_TM2_Request, AllPI_Alm_Request As Boolean
    ''' <summary>
    ''' Table row the request came from, derived from the focused control's TabIndex.
    ''' </summary>
    Friend AllPI_TM1_RowIndex, AllPI_TM2_RowIndex, AllPI_Alm_RowIndex As Integer
    Friend MixtureActive As Boolean

    ''' <summary>
    ''' Takes the same three arguments (action name, text, colour) that the AccessForm calls in this
    ''' code pass.
    ''' </summary>
    Private Delegate Sub AccessFormMarshalDelegate(action As String, textToAdd As String, textColor As Color)

    ''' <summary>
    ''' Layout is suspended while the panel is cleared and rebuilt, so it is laid out once at
    ''' ResumeLayout. Only row 0 receives controls, although RowCount and the row styles follow
    ''' TotalPIDev. With CurDevInd negative, no device data is read: the labels stay empty,
    ''' GroupBox1 keeps its old title and every on/off button shows a green "E".
    ''' </summary>
    Friend Sub InitializeTableLayoutCurrent()
        Dim myMargins As Padding
        Dim myTotalUnits As String = ""
        ' DeviceFunction "C" marks a controller and any other value is shown as a meter; the set
        ' point box below follows the same test.
        If CurDevInd >= 0 Then
            If ComPorts.allGiDevices(CurDevInd).DeviceFunction <> "C" Then
                GroupBox1.Text = "Meter PI Data"
            Else
                GroupBox1.Text = "Controller PI Data"
            End If
        End If
        GroupBox1.Visible = True
        TableLayoutPanel1.SuspendLayout()
        ClearTableLayout()
        ' Absolute widths 40, 140, 80, 120, 125, 125, 50 and 30 sum to 710 pixels, added in the
        ' order of the column indexes 0 to 7 used in Controls.Add below.
        TableLayoutPanel1.ColumnCount = 8
        TableLayoutPanel1.RowCount = TotalPIDev
        TableLayoutPanel1.CellBorderStyle = TableLayoutPanelCellBorderStyle.OutsetDouble
        'initialize each column
        TableLayoutPanel1.ColumnStyles.Clear()
        Dim ColumnStyleDeviceNum As ColumnStyle = New ColumnStyle
        ColumnStyleDeviceNum.SizeType = SizeType.Absolute
        ColumnStyleDeviceNum.Width = 40
        TableLayoutPanel1.ColumnStyles.Add(ColumnStyleDeviceNum)
        Dim ColumnStyleTagName As ColumnStyle = New ColumnStyle
        ColumnStyleTagName.SizeType = SizeType.Absolute
        ColumnStyleTagName.Width = 140
        TableLayoutPanel1.ColumnStyles.Add(ColumnStyleTagName)
        Dim ColumnStyleSetPoint As ColumnStyle = New ColumnStyle
        ColumnStyleSetPoint.SizeType = SizeType.Absolute
        ColumnStyleSetPoint.Width = 80
        TableLayoutPanel1.ColumnStyles.Add(ColumnStyleSetPoint)
        Dim ColumnStyleFlowRate As ColumnStyle = New ColumnStyle
        ColumnStyleFlowRate.SizeType = SizeType.Absolute
        ColumnStyleFlowRate.Width = 120
        TableLayoutPanel1.ColumnStyles.Add(ColumnStyleFlowRate)
        Dim ColumnStyleTotalizer As ColumnStyle = New ColumnStyle
        ColumnStyleTotalizer.SizeType = SizeType.Absolute
        ColumnStyleTotalizer.Width = 125
        TableLayoutPanel1.ColumnStyles.Add(ColumnStyleTotalizer)
        Dim ColumnStyleTotalizer2 As ColumnStyle = New ColumnStyle
        ColumnStyleTotalizer2.SizeType = SizeType.Absolute
        ColumnStyleTotalizer2.Width = 125
        TableLayoutPanel1.ColumnStyles.Add(ColumnStyleTotalizer2)
        Dim ColumnStyleFlowAlarm As ColumnStyle = New ColumnStyle
        ColumnStyleFlowAlarm.SizeType = SizeType.Absolute
        ColumnStyleFlowAlarm.Width = 50
        TableLayoutPanel1.ColumnStyles.Add(ColumnStyleFlowAlarm)
        Dim ColumnStyleDiagEvents As ColumnStyle = New ColumnStyle
        ColumnStyleDiagEvents.SizeType = SizeType.Absolute
        ColumnStyleDiagEvents.Width = 30
        TableLayoutPanel1.ColumnStyles.Add(ColumnStyleDiagEvents)
        'initialize each row
        TableLayoutPanel1.RowStyles.Clear()
        ' Every row gets a fixed 24-pixel height, one RowStyle per row in RowCount.
        For j As Integer = 0 To TableLayoutPanel1.RowCount - 1
            Dim RowStyle1 As RowStyle = New RowStyle
            RowStyle1.SizeType = SizeType.Absolute
            RowStyle1.Height = 24
            TableLayoutPanel1.RowStyles.Add(RowStyle1)
        Next
        'Create labels for first column
        DeviceNum(0) = New Label
        DeviceNum(0).Size = New System.Drawing.Size(34, 14)
        DeviceNum(0).TextAlign = System.Drawing.ContentAlignment.BottomLeft
        myMargins = DeviceNum(0).Margin
        ' Keeps the label's default left, right and bottom margins but sets the top to 4, the same
        ' top offset the other labels in the row use.
        DeviceNum(0).Margin = New System.Windows.Forms.Padding(myMargins.Left, 4, myMargins.Right, myMargins.Bottom)
        If CurDevInd >= 0 Then DeviceNum(0).Text = CStr(CurDevInd + 1)
        TableLayoutPanel1.Controls.Add(DeviceNum(0), 0, 0)
        'Create Labels for second column
        TagName(0) = New Label
        TagName(0).Size = New System.Drawing.Size(135, 14)
        TagName(0).TextAlign = System.Drawing.ContentAlignment.BottomLeft
        TagName(0).Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        If CurDevInd >= 0 Then TagName(0).Text = myDeviceName(CurDevInd)
        TableLayoutPanel1.Controls.Add(TagName(0), 1, 0)
        'Create SetPoint text box for third column
        SetPoint(0) = New TextBox
        SetPoint(0).Size = New System.Drawing.Size(75, 14)
        SetPoint(0).Multiline = False
        SetPoint(0).MaxLength = 10
        SetPoint(0).BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ' 50 is the lowest TabIndex the _All_Click handlers accept as a table control.
        SetPoint(0).TabIndex = 50
        AddHandler SetPoint(0).KeyPress, AddressOf SetPText_KeyPressCurrent
        SetPoint(0).Margin = New System.Windows.Forms.Padding(2, 2, 0, 0)
        If CurDevInd >= 0 Then
            ' For a meter the box is still placed in cell (2,0) but hidden and read only, so the
            ' column stays as an empty 80-pixel gap.
            If ComPorts.allGiDevices(CurDevInd).DeviceFunction <> "C" Then
                SetPoint(0).ReadOnly = True
                SetPoint(0).Visible = False
            Else
                SetPoint(0).Text = ComPorts.allPiDevices(CurDevInd).SetPoint
            End If
        End If
        TableLayoutPanel1.Controls.Add(SetPoint(0), 2, 0)
        'Create PI Flow Rate Labels for fourth column
        FlowRate(0) = New Label
        FlowRate(0).Size = New System.Drawing.Size(115, 14)
        FlowRate(0).TextAlign = System.Drawing.ContentAlignment.BottomLeft
        FlowRate(0).Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        ' Reading and units are joined with one space, e.g. "12.5" and "L/min" give "12.5 L/min".
        If CurDevInd >= 0 Then FlowRate(0).Text = ComPorts.allPiDevices(CurDevInd).VolFlow & " " & ComPorts.allGiDevices(CurDevInd).VolFlowUnits
        TableLayoutPanel1.Controls.Add(FlowRate(0), 3, 0)
        'Create PI Totalizer#1 Reading Labels for fifth column
        Totalizer(0) = New Label
        Totalizer(0).Size = New System.Drawing.Size(95, 14)
        Totalizer(0).TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Totalizer(0).Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Totalizer(0).Anchor = AnchorStyles.Left
        Totalizer(0).Location = New Point(0, 2)
        If CurDevInd >= 0 Then
            ' Both totalizer columns use the units from GetTotalUnitsAllPI for the same device.
            myTotalUnits = GetTotalUnitsAllPI(CurDevInd)
            Totalizer(0).Text = ComPorts.allPiDevices(CurDevInd).Total1Reading & " " & myTotalUnits
        End If
        'Create Totalizer On/Off panel and buttons for fifth column
        Tot1Panel(0) = New Panel
        Tot1Panel(0).Size = New Size(122, 20)
        Tot1OnOff(0) = New Button
        Tot1OnOff(0).Size = New Size(20, 20)
        Tot1OnOff(0).TextAlign = ContentAlignment.MiddleCenter
        Tot1OnOff(0).Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
        ' AndAlso keeps allGiDevices from being indexed with a negative CurDevInd; any mode other
        ' than "D" is shown as enabled.
        If CurDevInd >= 0 AndAlso ComPorts.allGiDevices(CurDevInd).Total1Mode = "D" Then
            Tot1OnOff(0).BackColor = Color.Red
            Tot1OnOff(0).Text = "D"
        Else
            Tot1OnOff(0).BackColor = Color.GreenYellow
            Tot1OnOff(0).Text = "E"
        End If
        Tot1OnOff(0).Anchor = AnchorStyles.Right
        Tot1OnOff(0).Location = New Point(102, 0)
        AddHandler Tot1OnOff(0).Click, AddressOf Tot1_OnOff_Click
        Tot1Panel(0).Controls.Add(Totalizer(0))
        Tot1Panel(0).Controls.Add(Tot1OnOff(0))
        toolTip1.SetToolTip(Tot1OnOff(0), "Totalizer#1 On/Off control")
        TableLayoutPanel1.Controls.Add(Tot1Panel(0), 4, 0)
        'Create PI Totalizer#2 Reading Labels for sixth column
        Totalizer2(0) = New Label
        Totalizer2(0).Size = New System.Drawing.Size(95, 14)
        Totalizer2(0).TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Totalizer2(0).Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        If CurDevInd >= 0 Then
            myTotalUnits = GetTotalUnitsAllPI(CurDevInd)
            Totalizer2(0).Text = ComPorts.allPiDevices(CurDevInd).Total2Reading & " " & myTotalUnits
        End If
        'Create Totalizer#2 On/Off panel and buttons for sixth column
        Tot2Panel(0) = New Panel
        Tot2Panel(0).Size = New Size(122, 20)
        Tot2OnOff(0) = New Button
        Tot2OnOff(0).Size = New Size(20, 20)
        Tot2OnOff(0).TextAlign = ContentAlignment.MiddleCenter
        Tot2OnOff(0).Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
        If CurDevInd >= 0 AndAlso ComPorts.allGiDevices(CurDevInd).Total2Mode = "D" Then
            Tot2OnOff(0).BackColor = Color.Red
            Tot2OnOff(0).Text = "D"
        Else
            Tot2OnOff(0).BackColor = Color.GreenYellow
            Tot2OnOff(0).Text = "E"
        End If
        Tot2OnOff(0).Anchor = AnchorStyles.Right
        Tot2OnOff(0).Location = New Point(102, 0)
        AddHandler Tot2OnOff(0).Click, AddressOf Tot2_OnOff_Click
        Tot2Panel(0).Controls.Add(Totalizer2(0))
        Tot2Panel(0).Controls.Add(Tot2OnOff(0))
        toolTip1.SetToolTip(Tot2OnOff(0), "Totalizer#2 On/Off control")
        TableLayoutPanel1.Controls.Add(Tot2Panel(0), 5, 0)
        'Create PI Alarm Contact Labels for seventh column
        FlowAlarm(0) = New Label
        FlowAlarm(0).Size = New System.Drawing.Size(18, 14)
        FlowAlarm(0).TextAlign = System.Drawing.ContentAlignment.BottomLeft
        FlowAlarm(0).Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
        If CurDevInd >= 0 Then FlowAlarm(0).Text = ComPorts.allPiDevices(CurDevInd).FlowAlarmReading
        'Create Alarm On/Off panel and buttons for seventh column
        AlmPanel(0) = New Panel
        AlmPanel(0).Size = New Size(49, 20)
        ' The alarm panel is 49 wide and its button sits at x=28, so the button's right edge is at
        ' 48.
        AlmOnOff(0) = New Button
        AlmOnOff(0).Size = New System.Drawing.Size(20, 20)
        AlmOnOff(0).TextAlign = ContentAlignment.MiddleCenter
        AlmOnOff(0).Margin = New Padding(0, 0, 0, 0)
        If CurDevInd >= 0 AndAlso ComPorts.allGiDevices(CurDevInd).FlowAlarmMode = "D" Then
            AlmOnOff(0).BackColor = Color.Red
            AlmOnOff(0).Text = "D"
        Else
            AlmOnOff(0).BackColor = Color.GreenYellow
            AlmOnOff(0).Text = "E"
        End If
        AlmOnOff(0).Anchor = AnchorStyles.Right
        AlmOnOff(0).Location = New Point(28, 0)
        AddHandler AlmOnOff(0).Click, AddressOf Alm_OnOff_Click
        AlmPanel(0).Controls.Add(FlowAlarm(0))
        AlmPanel(0).Controls.Add(AlmOnOff(0))
        toolTip1.SetToolTip(AlmOnOff(0), "Alarm On/Off control")
        TableLayoutPanel1.Controls.Add(AlmPanel(0), 6, 0)
        'Create PI Diagonostic Event Labels for eighth column
        DiagEvents(0) = New Label
        DiagEvents(0).Size = New System.Drawing.Size(30, 14)
        DiagEvents(0).TextAlign = System.Drawing.ContentAlignment.BottomLeft
        DiagEvents(0).Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        ' Shows the device's diagnostic event register in the last, 30-pixel column.
        If CurDevInd >= 0 Then DiagEvents(0).Text = ComPorts.allPiDevices(CurDevInd).DiagnosticEventReg
        TableLayoutPanel1.Controls.Add(DiagEvents(0), 7, 0)

        TableLayoutPanel1.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Toggles totalizer 1 of the current device: "D" on the button queues "t,1,E", anything else
    ''' queues "t,1,D". The button text is not changed here, so a repeat click sends the same
    ''' command until something updates Tot1OnOff(0).Text.
    ''' </summary>
    Private Sub Tot1_OnOff_Click(sender As Object, e As EventArgs)
        If Tot1OnOff(0).Text = "D" Then
            ComPorts.SendComandToTxQueue("t,1,E")
        Else
            ComPorts.SendComandToTxQueue("t,1,D")
        End If
    End Sub
    ''' <summary>
    ''' Same toggle as Tot1_OnOff_Click for totalizer 2, reading Tot2OnOff(0) and queuing "t,2,E" or
    ''' "t,2,D".
    ''' </summary>
    Private Sub Tot2_OnOff_Click(sender As Object, e As EventArgs)
        If Tot2OnOff(0).Text = "D" Then
            ComPorts.SendComandToTxQueue("t,2,E")
        Else
            ComPorts.SendComandToTxQueue("t,2,D")
        End If
    End Sub
    ''' <summary>
    ''' Alarm toggle; the command carries no totalizer number, only "a,E" or "a,D".
    ''' </summary>
    Private Sub Alm_OnOff_Click(sender As Object, e As EventArgs)
        If AlmOnOff(0).Text = "D" Then
            ComPorts.SendComandToTxQueue("a,E")
        Else
            ComPorts.SendComandToTxQueue("a,D")
        End If
    End Sub
    ''' <summary>
    ''' Rows of the all-devices table take four tab stops each, with totalizer 1 at 51 + 4 × row, so
    ''' the row comes back as (TabIndex − 51) / 4. A focused control below 50 leaves every field
    ''' untouched.
    ''' </summary>
    Private Sub Tot1_OnOff_All_Click(sender As Object, e As EventArgs)
        Dim DevI, rowIndex As Integer
        Dim currCtrl As Control = FindFocussedControl(Me)
        If currCtrl.TabIndex >= 50 Then
            ' E.g. TabIndex 59 gives (59 − 51) / 4 = 2, so row 2; CInt rounds the Double division
            ' result to the nearest integer.
            rowIndex = CInt((currCtrl.TabIndex - 51) / 4)
            DevI = AllPIDevIndexes(rowIndex)
            Me.AllPI_TM1_Index = DevI
            Me.AllPI_TM1_RowIndex = rowIndex
            Me.strAllPI_TM1_Address = ComPorts.allGiDevices(DevI).RS485Address
            If Me.Tot1OnOff(rowIndex).Text = "D" Then
                Me.AllPI_TM1_Value = "E"
            Else
                Me.AllPI_TM1_Value = "D"
            End If
            ' The flag is set last, so code that acts on it finds index, row, address and value
            ' already in place.
            Me.AllPI_TM1_Request = True
        Else
        End If
    End Sub
    Private Sub Tot2_OnOff_All_Click(sender As Object, e As EventArgs)
        Dim DevI, rowIndex As Integer
        Dim currCtrl As Control = FindFocussedControl(Me)
        If currCtrl.TabIndex >= 50 Then
            ' Totalizer 2 buttons sit one tab stop later, 52 + 4 × row; TabIndex 56 gives (56 −
            ' 52) / 4 = row 1.
            rowIndex = CInt((currCtrl.TabIndex - 52) / 4)
            DevI = AllPIDevIndexes(rowIndex)
            Me.AllPI_TM2_Index = DevI
            Me.AllPI_TM2_RowIndex = rowIndex
            Me.strAllPI_TM2_Address = ComPorts.allGiDevices(DevI).RS485Address
            If Me.Tot2OnOff(rowIndex).Text = "D" Then
                Me.AllPI_TM2_Value = "E"
            Else
                Me.AllPI_TM2_Value = "D"
            End If
            Me.AllPI_TM2_Request = True
        Else
        End If
    End Sub
    Private Sub Alm_OnOff_All_Click(sender As Object, e As EventArgs)
        Dim DevI, rowIndex As Integer
        Dim currCtrl As Control = FindFocussedControl(Me)
        If currCtrl.TabIndex >= 50 Then
            ' Alarm buttons sit at 53 + 4 × row; TabIndex 57 gives (57 − 53) / 4 = row 1.
            rowIndex = CInt((currCtrl.TabIndex - 53) / 4)
            DevI = AllPIDevIndexes(rowIndex)
            Me.AllPI_Alm_Index = DevI
            Me.AllPI_Alm_RowIndex = rowIndex
            Me.strAllPI_Alm_Address = ComPorts.allGiDevices(DevI).RS485Address
            If Me.AlmOnOff(rowIndex).Text = "D" Then
                Me.AllPI_Alm_Value = "E"
            Else
                Me.AllPI_Alm_Value = "D"
            End If
            Me.AllPI_Alm_Request = True
        Else
        End If
    End Sub
    Private Sub GasMixtureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GasMixtureToolStripMenuItem.Click
        Dim I As Integer

        ' MixtureActive is set before the port is checked and is not cleared here.
        MixtureActive = True
        ' The port is opened and the settings and status displays are refreshed through AccessForm
        ' only when it is not already open.
        If Not UserPort1.PortOpen Then
            UserPort1.PortOpen = UserPort1.OpenComPort()
            UserPort1.ReadyToTransmit = True
            AccessForm("DisplayCurrentSettings", "", Color.Black)
            AccessForm("DisplayStatus", "", Color.Black)
        End If
        'Reset AllPIDevIndexes
        For I = 0 To 63
            AllPIDevIndexes(I) = -1
        Next
        SyncAllActiveDev()
    End Sub
End Class
