''' <summary>
''' Measuring Units &amp; K-Factors: the flow units and the user defined unit, read from "u" and
''' the "mr" registers 26 to 28.
''' </summary>
Public Class FindDirectoriesPanel : Inherits TaskPanelBase

    Public Shared panelInstance As FindDirectoriesPanel
    Friend cmbVolUnits As New ComboBox
    Friend cmbKFMode As New ComboBox
    Friend txtUDUfactor As New TextBox
    Friend cmbTimeBase As New ComboBox
    Friend chbUseDensity As New CheckBox

    ''' <summary>
    ''' Creates the panel on the first call, then returns that same shared instance on every later
    ''' call.
    ''' </summary>
    Public Shared Function GetInstance() As FindDirectoriesPanel
        If (panelInstance Is Nothing) Then panelInstance = New FindDirectoriesPanel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.DescriptionTextBox.Text = "Reads the flow units, the flow conditions and the user defined unit."
        ' In Windows Forms a single ampersand marks a mnemonic, so the doubled one shows as one
        ' literal ampersand.
        Me.GroupBox2.Text = "Measuring Units && K-Factors"
        Me.ExececuteMethodButton.Visible = False
        ' DropDownList lets only listed items be chosen, so the box never holds typed text; the
        ' list has 22 entries, from index 0 for "%FS" to index 21 for "USER".
        cmbVolUnits.DropDownStyle = ComboBoxStyle.DropDownList
        cmbVolUnits.Items.AddRange(New Object() {"%FS", "ml/sec", "ml/min", "ml/hr", "ml/day", "litr/sec", "litr/min", "litr/hr", "litr/day", "m^3/sec", "m^3/min", "m^3/hr", "m^3/day", "f^3/sec", "f^3/min", "f^3/hr", "f^3/day", "gal/sec", "gal/min", "gal/hr", "gal/day", "USER"})
        cmbTimeBase.DropDownStyle = ComboBoxStyle.DropDownList
        cmbTimeBase.Items.AddRange(New Object() {"Second", "Minute", "Hour", "Day"})
        AddRow("Flow Units:", cmbVolUnits)
        ' cmbKFMode is given no items in this constructor.
        AddRow("Flow Conditions:", cmbKFMode)
        AddRow("User Defined Unit K-Factor:", txtUDUfactor)
        AddRow("User Defined Unit Time Base:", cmbTimeBase)
        AddRow("User Defined Unit Uses Density:", chbUseDensity)
        ReadCommands = New String() {"u", "mr,26", "mr,27", "mr,28"}
    End Sub
End Class
