''' <summary>
''' System Events Latch Register: which events are latched, read from "dl".
''' </summary>
Public Class SEM_Panel : Inherits TaskPanelBase

    ''' <summary>
    ''' One shared instance, created on the first GetInstance call and returned on every later call.
    ''' </summary>
    Public Shared panelInstance As SEM_Panel
    ''' <summary>
    ''' One check box for each of the 16 latch bits, indexed 0 to 15. Only boxes with a matching
    ''' entry in ComPorts.EventCodeDesc get a row in GroupBox2.
    ''' </summary>
    Friend chkMask(15) As CheckBox

    Public Shared Function GetInstance() As SEM_Panel
        If (panelInstance Is Nothing) Then panelInstance = New SEM_Panel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.DescriptionTextBox.Text = "Reads the system events latch register: a checked box latches the event."
        Me.GroupBox2.Text = "System Events Latch Register"
        Me.ExececuteMethodButton.Visible = False
        For a As Integer = 0 To 15
            chkMask(a) = New CheckBox
            ' Every chkMask entry is a CheckBox, even one past the end of EventCodeDesc, but only
            ' boxes that have a description get added to the panel.
            If a < ComPorts.EventCodeDesc.Length Then AddRow(ComPorts.EventCodeDesc(a) & ":", chkMask(a))
        Next
        ' Queued by ReadValues when the panel loads or "Reset Values" is clicked. The "Set Values"
        ' button is hidden, so the panel only reads.
        ReadCommands = New String() {"dl"}
    End Sub
End Class
