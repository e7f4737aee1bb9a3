' Builds and drives a grid on the form with one row per entry in AllPIDevIndexes. Each row shows a
' device number, tag name, setpoint, flow, two totalizers with on/off buttons, a flow alarm with
' its button, and diagnostic events. InitializeTableLayout creates each row's controls into
' parallel Friend arrays indexed by row, and reads values from ComPorts.allPiDevices and
' ComPorts.allGiDevices at the same device index. The setpoint boxes share SetPText_KeyPress,
' which filters keys and, on Enter, uses FindFocussedControl and the grid's TabIndex numbering to
' find the row, then records a pending setpoint request in shared fields. SetPText_KeyPressCurrent
' is a single-device variant that stores the value and queues the command directly.
Partial Class MainForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by SetPText_KeyPressCurrent to the RS485 address of the device at CurDevInd, just before
    ''' that device's setpoint command is queued.
    ''' </summary>
    Public strCurrentAddress As String
    ''' <summary>
    ''' Address part of the pending grid setpoint request, written together with AllPI_SP_Index,
    ''' AllPI_SP_Value and AllPISPRequest in SetPText_KeyPress.
    ''' </summary>
    Public strAllPI_SP_Address As String

    ''' <summary>
    ''' Device index used by SetPText_KeyPressCurrent for both ComPorts arrays; it must be valid
    ''' there before Enter is pressed in SetPoint(0).
    ''' </summary>
    Public CurDevInd As Integer
    ''' <summary>
    ''' Tag names indexed by device index, not by grid row, read for column 1.
    ''' </summary>
    Public myDeviceName As String()
    ''' <summary>
    ''' Number of grid rows; InitializeTableLayout sets RowCount from it and loops over that many
    ''' entries of AllPIDevIndexes and of each control array, so all of those arrays need at least
    ''' this many elements.
    ''' </summary>
    Friend TotalPIDev As Integer
    ''' <summary>
    ''' Set to True last by SetPText_KeyPress, after the index, address and value of the request
    ''' have been stored.
    ''' </summary>
    Friend AllPISPRequest As Boolean
    ''' <summary>
    ''' Device index (not grid row) of the pending setpoint request.
    ''' </summary>
    Friend AllPI_SP_Index As Integer
    ''' <summary>
    ''' Setpoint text normalized through Val and CStr, e.g. "007.50" becomes "7.5".
    ''' </summary>
    Friend AllPI_SP_Value As String
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' The control arrays from here down are parallel: element r of each belongs to grid row r, and
    ''' every InitializeTableLayout call overwrites them with new controls.
    ''' </summary>
    Friend DeviceNum() As System.Windows.Forms.Label
    Friend TagName() As System.Windows.Forms.Label
    Friend SetPoint() As System.Windows.Forms.TextBox
    Friend FlowRate() As System.Windows.Forms.Label
    Friend Totalizer() As System.Windows.Forms.Label
    Friend Totalizer2() As System.Windows.Forms.Label
    Friend FlowAlarm() As System.Windows.Forms.Label
    Friend DiagEvents() As System.Windows.Forms.Label
    Friend Tot1OnOff() As System.Windows.Forms.Button
    Friend Tot2OnOff() As System.Windows.Forms.Button
    Friend AlmOnOff() As System.Windows.Forms.Button
    ''' <summary>
    ''' Each panel puts a value label on the left and a 20-pixel on/off button on the right so both
    ''' fit in one table cell.
    ''' </summary>
    Friend Tot1Panel() As System.Windows.Forms.Panel
    Friend Tot2Panel() As System.Windows.Forms.Panel
    Friend AlmPanel() As System.Windows.Forms.Panel
    Private toolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Maps grid row to device index; a negative entry leaves that row's texts blank and its
    ''' buttons green-yellow "E".
    ''' </summary>
    Friend Shared AllPIDevIndexes() As Integer

    ''' <summary>
    ''' Rebuilds the whole grid: clears it, sets eight fixed-width columns and TotalPIDev rows of 24
    ''' pixels, then fills one column at a time, each loop walking all rows. Layout is suspended for
    ''' the whole rebuild and resumed at the end, so the panel is laid out once rather than after
    ''' each added control.
    ''' </summary>
    Friend Sub InitializeTableLayout()
        Dim devIndex As Integer
        Dim totalUnits As String = ""
        GroupBox1.Visible = True
        TableLayoutPanel1.SuspendLayout()
        ClearTableLayout()
        ' Column widths below total 40+140+80+120+125+125+50+30 = 710 pixels: device number, tag,
        ' setpoint, flow, totalizer 1, totalizer 2, alarm, diagnostics.
        TableLayoutPanel1.ColumnCount = 8
        TableLayoutPanel1.RowCount = TotalPIDev
        TableLayoutPanel1.CellBorderStyle = TableLayoutPanelCellBorderStyle.OutsetDouble
        TableLayoutPanel1.ColumnStyles.Clear()

        Dim col0 As New ColumnStyle()
        col0.SizeType = SizeType.Absolute
        col0.Width = 40
        TableLayoutPanel1.ColumnStyles.Add(col0)
        Dim col1 As New ColumnStyle()
        col1.SizeType = SizeType.Absolute
        col1.Width = 140
        TableLayoutPanel1.ColumnStyles.Add(col1)
        Dim col2 As New ColumnStyle()
        col2.SizeType = SizeType.Absolute
        col2.Width = 80
        TableLayoutPanel1.ColumnStyles.Add(col2)
        Dim col3 As New ColumnStyle()
        col3.SizeType = SizeType.Absolute
        col3.Width = 120
        TableLayoutPanel1.ColumnStyles.Add(col3)
        Dim col4 As New ColumnStyle()
        col4.SizeType = SizeType.Absolute
        col4.Width = 125
        TableLayoutPanel1.ColumnStyles.Add(col4)
        Dim col5 As New ColumnStyle()
        col5.SizeType = SizeType.Absolute
        col5.Width = 125
        TableLayoutPanel1.ColumnStyles.Add(col5)
        Dim col6 As New ColumnStyle()
        col6.SizeType = SizeType.Absolute
        col6.Width = 50
        TableLayoutPanel1.ColumnStyles.Add(col6)
        Dim col7 As New ColumnStyle()
        col7.SizeType = SizeType.Absolute
        col7.Width = 30
        TableLayoutPanel1.ColumnStyles.Add(col7)

        TableLayoutPanel1.RowStyles.Clear()
        For k As Integer = 0 To TableLayoutPanel1.RowCount - 1
            Dim rowStyle As New RowStyle()
            rowStyle.SizeType = SizeType.Absolute
            rowStyle.Height = 24
            TableLayoutPanel1.RowStyles.Add(rowStyle)
        Next

        For m As Integer = 0 To TableLayoutPanel1.RowCount - 1
            devIndex = AllPIDevIndexes(m)
            DeviceNum(m) = New Label()
            DeviceNum(m).Size = New Size(34, 14)
            DeviceNum(m).TextAlign = ContentAlignment.BottomLeft
            Dim pad As Padding = DeviceNum(m).Margin
            DeviceNum(m).Margin = New Padding(pad.Left, 4, pad.Right, pad.Bottom)
            ' Device numbers are shown one-based, so device index 0 displays as "1".
            If devIndex >= 0 Then DeviceNum(m).Text = CStr(devIndex + 1)
            TableLayoutPanel1.Controls.Add(DeviceNum(m), 0, m)
        Next

        For o As Integer = 0 To TableLayoutPanel1.RowCount - 1
            devIndex = AllPIDevIndexes(o)
            TagName(o) = New Label()
            TagName(o).Size = New Size(135, 14)
            TagName(o).TextAlign = ContentAlignment.BottomLeft
            TagName(o).Margin = New Padding(0, 4, 0, 0)
            If devIndex >= 0 Then TagName(o).Text = myDeviceName(devIndex)
            TableLayoutPanel1.Controls.Add(TagName(o), 1, o)
        Next

        For p As Integer = 0 To TableLayoutPanel1.RowCount - 1
            devIndex = AllPIDevIndexes(p)
            SetPoint(p) = New TextBox()
            SetPoint(p).Size = New Size(75, 14)
            SetPoint(p).Multiline = False
            SetPoint(p).MaxLength = 10
            SetPoint(p).BorderStyle = BorderStyle.FixedSingle
            ' Each row takes four consecutive tab indexes starting at 50: setpoint r*4+50,
            ' totalizer 1 button +51, totalizer 2 button +52, alarm button +53. For row 2 these
            ' are 58, 59, 60 and 61. SetPText_KeyPress relies on this scheme to recover the row
            ' from the setpoint box's TabIndex.
            SetPoint(p).TabIndex = p * 4 + 50
            AddHandler SetPoint(p).KeyPress, AddressOf SetPText_KeyPress
            SetPoint(p).Margin = New Padding(2, 2, 0, 0)
            If devIndex >= 0 Then
                ' Only devices whose DeviceFunction is "C" get an editable setpoint prefilled from
                ' allPiDevices; the others keep an empty hidden box so column 2 still holds a
                ' control. Rows with a negative index keep a visible, empty box.
                If ComPorts.allGiDevices(devIndex).DeviceFunction <> "C" Then
                    SetPoint(p).ReadOnly = True
                    SetPoint(p).Visible = False
                Else
                    SetPoint(p).Text = ComPorts.allPiDevices(devIndex).SetPoint
                End If
            End If
            TableLayoutPanel1.Controls.Add(SetPoint(p), 2, p)
        Next

        For q As Integer = 0 To TableLayoutPanel1.RowCount - 1
            devIndex = AllPIDevIndexes(q)
            FlowRate(q) = New Label()
            FlowRate(q).Size = New Size(115, 14)
            FlowRate(q).TextAlign = ContentAlignment.BottomLeft
            FlowRate(q).Margin = New Padding(0, 4, 0, 0)
            ' Flow text is the value from allPiDevices followed by the units from allGiDevices,
            ' both taken at the same device index.
            If devIndex >= 0 Then FlowRate(q).Text = ComPorts.allPiDevices(devIndex).VolFlow & " " & ComPorts.allGiDevices(devIndex).VolFlowUnits
            TableLayoutPanel1.Controls.Add(FlowRate(q), 3, q)
        Next

        For r As Integer = 0 To TableLayoutPanel1.RowCount - 1
            devIndex = AllPIDevIndexes(r)
            Totalizer(r) = New Label()
            Totalizer(r).Size = New Size(95, 14)
            Totalizer(r).TextAlign = ContentAlignment.BottomLeft
            Totalizer(r).Margin = New Padding(0, 4, 0, 0)
            Totalizer(r).Anchor = AnchorStyles.Left
            Totalizer(r).Location = New Point(0, 2)
            If devIndex >= 0 Then
                ' Both totalizer columns use the same units string from GetTotalUnitsAllPI.
                totalUnits = GetTotalUnitsAllPI(devIndex)
                Totalizer(r).Text = ComPorts.allPiDevices(devIndex).Total1Reading & " " & totalUnits
            End If
            Tot1Panel(r) = New Panel()
            Tot1Panel(r).Size = New Size(122, 20)
            Tot1OnOff(r) = New Button()
            Tot1OnOff(r).Size = New Size(20, 20)
            Tot1OnOff(r).TextAlign = ContentAlignment.MiddleCenter
            Tot1OnOff(r).Margin = New Padding(0, 0, 0, 0)
            ' Mode "D" shows a red "D" button; any other mode, and any blank row, shows a
            ' green-yellow "E".
            If devIndex >= 0 AndAlso ComPorts.allGiDevices(devIndex).Total1Mode = "D" Then
                Tot1OnOff(r).BackColor = Color.Red
                Tot1OnOff(r).Text = "D"
            Else
                Tot1OnOff(r).BackColor = Color.GreenYellow
                Tot1OnOff(r).Text = "E"
            End If
            Tot1OnOff(r).Anchor = AnchorStyles.Right
            ' At x 102 the 20-pixel button ends exactly at the panel's 122-pixel edge, leaving the
            ' label at x 0 on the left.
            Tot1OnOff(r).Location = New Point(102, 0)
            Tot1OnOff(r).TabIndex = r * 4 + 51
            AddHandler Tot1OnOff(r).Click, AddressOf Tot1_OnOff_All_Click
            Tot1Panel(r).Controls.Add(Totalizer(r))
            Tot1Panel(r).Controls.Add(Tot1OnOff(r))
            toolTip1.SetToolTip(Tot1OnOff(r), "Totalizer#1 On/Off control")
            TableLayoutPanel1.Controls.Add(Tot1Panel(r), 4, r)
        Next

        For s As Integer = 0 To TableLayoutPanel1.RowCount - 1
            devIndex = AllPIDevIndexes(s)
            Totalizer2(s) = New Label()
            Totalizer2(s).Size = New Size(95, 14)
            Totalizer2(s).TextAlign = ContentAlignment.BottomLeft
            Totalizer2(s).Margin = New Padding(0, 4, 0, 0)
            Totalizer2(s).Anchor = AnchorStyles.Left
            Totalizer2(s).Location = New Point(0, 2)
            If devIndex >= 0 Then
                totalUnits = GetTotalUnitsAllPI(devIndex)
                Totalizer2(s).Text = ComPorts.allPiDevices(devIndex).Total2Reading & " " & totalUnits
            End If
            Tot2Panel(s) = New Panel()
            Tot2Panel(s).Size = New Size(122, 20)
            Tot2OnOff(s) = New Button()
            Tot2OnOff(s).Size = New Size(20, 20)
            Tot2OnOff(s).TextAlign = ContentAlignment.MiddleCenter
            Tot2OnOff(s).Margin = New Padding(0, 0, 0, 0)
            If devIndex >= 0 AndAlso ComPorts.allGiDevices(devIndex).Total2Mode = "D" Then
                Tot2OnOff(s).BackColor = Color.Red
                Tot2OnOff(s).Text = "D"
            Else
                Tot2OnOff(s).BackColor = Color.GreenYellow
                Tot2OnOff(s).Text = "E"
            End If
            Tot2OnOff(s).Anchor = AnchorStyles.Right
            Tot2OnOff(s).Location = New Point(102, 0)
            Tot2OnOff(s).TabIndex = s * 4 + 52
            AddHandler Tot2OnOff(s).Click, AddressOf Tot2_OnOff_All_Click
            Tot2Panel(s).Controls.Add(Totalizer2(s))
            Tot2Panel(s).Controls.Add(Tot2OnOff(s))
            toolTip1.SetToolTip(Tot2OnOff(s), "Totalizer#2 On/Off control")
            TableLayoutPanel1.Controls.Add(Tot2Panel(s), 5, s)
        Next

        For t As Integer = 0 To TableLayoutPanel1.RowCount - 1
            devIndex = AllPIDevIndexes(t)
            FlowAlarm(t) = New Label()
            FlowAlarm(t).Size = New Size(18, 14)
            FlowAlarm(t).TextAlign = ContentAlignment.BottomLeft
            FlowAlarm(t).Margin = New Padding(0, 0, 0, 0)
            If devIndex >= 0 Then FlowAlarm(t).Text = ComPorts.allPiDevices(devIndex).FlowAlarmReading
            AlmPanel(t) = New Panel()
            AlmPanel(t).Size = New Size(49, 20)
            AlmOnOff(t) = New Button()
            AlmOnOff(t).Size = New Size(20, 20)
            AlmOnOff(t).TextAlign = ContentAlignment.MiddleCenter
            AlmOnOff(t).Margin = New Padding(0, 0, 0, 0)
            If devIndex >= 0 AndAlso ComPorts.allGiDevices(devIndex).FlowAlarmMode = "D" Then
                AlmOnOff(t).BackColor = Color.Red
                AlmOnOff(t).Text = "D"
            Else
                AlmOnOff(t).BackColor = Color.GreenYellow
                AlmOnOff(t).Text = "E"
            End If
            AlmOnOff(t).Anchor = AnchorStyles.Right
            ' The alarm panel is 49 wide, so a button at x 28 ends at 48 and leaves the 18-pixel
            ' alarm label on the left.
            AlmOnOff(t).Location = New Point(28, 0)
            AlmOnOff(t).TabIndex = t * 4 + 53
            AddHandler AlmOnOff(t).Click, AddressOf Alm_OnOff_All_Click
            AlmPanel(t).Controls.Add(FlowAlarm(t))
            AlmPanel(t).Controls.Add(AlmOnOff(t))
            toolTip1.SetToolTip(AlmOnOff(t), "Alarm On/Off control")
            TableLayoutPanel1.Controls.Add(AlmPanel(t), 6, t)
        Next

        For u As Integer = 0 To TableLayoutPanel1.RowCount - 1
            devIndex = AllPIDevIndexes(u)
            DiagEvents(u) = New Label()
            DiagEvents(u).Size = New Size(44, 14)
            DiagEvents(u).TextAlign = ContentAlignment.BottomLeft
            DiagEvents(u).Margin = New Padding(0, 4, 0, 0)
            If devIndex >= 0 Then DiagEvents(u).Text = ComPorts.allPiDevices(devIndex).DiagnosticEventReg
            TableLayoutPanel1.Controls.Add(DiagEvents(u), 7, u)
        Next

        TableLayoutPanel1.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Key filter for the grid setpoint boxes. Digits, backspace (8) and period (46) pass through
    ''' untouched. Enter (13) in a non-empty box with a tab index of 50 or more records a setpoint
    ''' request and returns without handling the key; Enter on an empty box also passes through
    ''' unhandled. Every other key has keyCode set to 0 and is swallowed through e.Handled.
    ''' </summary>
    Friend Sub SetPText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim focused As Control
        Dim devIndex As Integer
        Dim keyCode As Integer = Asc(e.KeyChar)
        Dim rowIndex As Integer
        If Not IsNumeric(Chr(keyCode)) And Not (keyCode = 8) And Not (keyCode = 46) Then
            If keyCode = 13 Then
                focused = FindFocussedControl(Me)
                If focused.TabIndex >= 50 Then
                    ' For a setpoint box the offset is a multiple of four, e.g. TabIndex 58 gives
                    ' (58-50)/4 = 2, which is row 2.
                    rowIndex = CInt((focused.TabIndex - 50) / 4)
                    devIndex = AllPIDevIndexes(rowIndex)
                    ' An empty box makes no request.
                    If Len(SetPoint(rowIndex).Text) > 0 Then
                        AllPI_SP_Index = devIndex
                        strAllPI_SP_Address = ComPorts.allGiDevices(devIndex).RS485Address
                        ' Val parses only the leading numeric part, so "12.5.3" is stored as
                        ' "12.5".
                        AllPI_SP_Value = CStr(Val(SetPoint(rowIndex).Text))
                        AllPISPRequest = True
                        Exit Sub
                    End If
                End If
            Else
                keyCode = 0
            End If
        End If
        ' Only keys marked 0 above are suppressed; allowed keys and Enter keep a non-zero keyCode.
        If keyCode = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same key filter as SetPText_KeyPress, but always for row 0 and the device at CurDevInd. On
    ''' Enter with text, it stores the normalized value in that device's SetPoint, records the
    ''' device's address, then queues "s," plus the stored value, e.g. "12.50" queues "s,12.5". The
    ''' value must be stored first because the command string is read back from allPiDevices.
    ''' </summary>
    Friend Sub SetPText_KeyPressCurrent(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim keyCode As Integer = Asc(e.KeyChar)
        If Not IsNumeric(Chr(keyCode)) And Not (keyCode = 8) And Not (keyCode = 46) Then
            If keyCode = 13 Then
                If Len(SetPoint(0).Text) > 0 Then
                    ComPorts.allPiDevices(CurDevInd).SetPoint = CStr(Val(SetPoint(0).Text))
                    strCurrentAddress = ComPorts.allGiDevices(CurDevInd).RS485Address
                    ComPorts.SendComandToTxQueue("s," & ComPorts.allPiDevices(CurDevInd).SetPoint)
                    Exit Sub
                End If
            Else
                keyCode = 0
            End If
        End If
        If keyCode = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Walks down nested ContainerControls through ActiveControl until it reaches a control that is
    ''' not a container, and returns that control. If a container has no active control, the loop
    ''' ends on Nothing and Nothing is returned. Called with Me, the result is the control that has
    ''' focus within the form.
    ''' </summary>
    Public Function FindFocussedControl(ByVal ctr As Control) As Control
        Dim container As ContainerControl = TryCast(ctr, ContainerControl)
        Do While container IsNot Nothing
            ctr = container.ActiveControl
            container = TryCast(ctr, ContainerControl)
        Loop
        Return ctr
    End Function
End Class
