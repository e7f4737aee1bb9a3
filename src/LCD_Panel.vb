''' <summary>
''' Local Display: the display mode, screen time, contrast, back light and shown screens, read
''' from the "l" commands and "mr,28".
''' </summary>
Public Class LCD_Panel : Inherits TaskPanelBase

    Public Shared panelInstance As LCD_Panel
    Friend ComboBox1 As New ComboBox
    Friend NumericUpDown1 As New NumericUpDown
    Friend NumLCDContrast As New NumericUpDown
    Friend NumLCD_BL As New NumericUpDown
    ''' <summary>
    ''' Thirteen check boxes, indexes 0 to 12, filled in by the loop in the constructor.
    ''' </summary>
    Friend chkMask(12) As CheckBox

    Public Shared Function GetInstance() As LCD_Panel
        If (panelInstance Is Nothing) Then panelInstance = New LCD_Panel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.DescriptionTextBox.Text = "Reads the settings of the local display."
        Me.GroupBox2.Text = "Local Display"
        Me.ExececuteMethodButton.Visible = False
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.Items.AddRange(New Object() {"Static", "Scroll"})
        ' Raising the default maximum of 100 lets the screen time go up to 3600 seconds.
        NumericUpDown1.Maximum = 3600
        ' Contrast and back light both range from 0 to 255, above the default maximum of 100.
        NumLCDContrast.Maximum = 255
        NumLCD_BL.Maximum = 255
        AddRow("Display Mode:", ComboBox1)
        AddRow("Screen Time, Sec:", NumericUpDown1)
        AddRow("Contrast:", NumLCDContrast)
        AddRow("Back Light:", NumLCD_BL)
        For i As Integer = 0 To 12
            chkMask(i) = New CheckBox
            ' The caption is one-based, so chkMask(0) is shown as Screen #1 and chkMask(12) as
            ' Screen #13.
            AddRow("Screen #" & (i + 1) & ":", chkMask(i))
        Next
        ReadCommands = New String() {"l,m", "l,t", "l,c", "l,b", "l,s", "mr,28"}
    End Sub
End Class
