''' <summary>
''' System Events Register: each event's state ("de") and whether it is masked ("dm").
''' </summary>
Public Class AER_Panel : Inherits TaskPanelBase

    Public Shared panelInstance As AER_Panel
    ''' <summary>
    ''' Both arrays are declared with upper bound 13, giving 14 slots, one per row built in the
    ''' constructor.
    ''' </summary>
    Friend Ulabels(13) As Label
    Friend chkMask(13) As CheckBox

    ''' <summary>
    ''' Creates the panel on the first call and returns that same instance on every later call.
    ''' </summary>
    Public Shared Function GetInstance() As AER_Panel
        If (panelInstance Is Nothing) Then panelInstance = New AER_Panel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.DescriptionTextBox.Text = "Reads the system events register: X marks an event that is set, O one that is clear; a checked box masks the event."
        Me.GroupBox2.Text = "System Events Register"
        Me.ExececuteMethodButton.Visible = False
        ' Builds 14 rows; index a picks the event description, the value label and the mask box
        ' for the same row.
        For a As Integer = 0 To 13
            Ulabels(a) = New Label
            chkMask(a) = New CheckBox
            chkMask(a).Text = "Mask"
            AddRow(ComPorts.EventCodeDesc(a) & ":", Ulabels(a))
            ' Places the box 40 pixels right of the label's left edge and 3 pixels above its top,
            ' on the label's row.
            chkMask(a).Location = New Point(Ulabels(a).Left + 40, Ulabels(a).Top - 3)
            GroupBox2.Controls.Add(chkMask(a))
        Next
        ReadCommands = New String() {"de", "dm"}
    End Sub
End Class
