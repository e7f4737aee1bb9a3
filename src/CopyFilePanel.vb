''' <summary>
''' General Info: the device's identity, read from "di" and the "mr" registers that hold it.
''' </summary>
Public Class CopyFilePanel : Inherits TaskPanelBase

    ''' <summary>
    ''' Holds the single panel that GetInstance creates; it stays Nothing until the first call.
    ''' </summary>
    Public Shared panelInstance As CopyFilePanel
    Friend lblSerialNumber As New Label
    Friend lblModelNumber As New Label
    Friend lblTagNumber As New Label
    Friend lblDeviceFunction As New Label
    Friend lblMeterFullScale As New Label
    Friend lblFlowingFluid As New Label
    Friend lblTPOption As New Label

    ''' <summary>
    ''' The first call builds the panel and later calls return that same object, so every caller
    ''' shares one set of labels.
    ''' </summary>
    Public Shared Function GetInstance() As CopyFilePanel
        If (panelInstance Is Nothing) Then panelInstance = New CopyFilePanel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New()
        Me.DescriptionTextBox.Text = "Reads the general information of the device."
        Me.GroupBox2.Text = "General Info"
        ' The panel only reads the device, so the button that would run a method is hidden.
        Me.ExececuteMethodButton.Visible = False
        AddRow("Serial Number:", lblSerialNumber)
        AddRow("Model Number:", lblModelNumber)
        AddRow("Tag Number:", lblTagNumber)
        AddRow("Device Function:", lblDeviceFunction)
        AddRow("Full Scale Flow:", lblMeterFullScale)
        AddRow("Flowing Fluid:", lblFlowingFluid)
        AddRow("TP Option / Mated Device:", lblTPOption)
        ' Six reads: "di" first, then the "mr" registers 1, 2, 130, 125 and 120, in that order.
        ReadCommands = New String() {"di", "mr,1", "mr,2", "mr,130", "mr,125", "mr,120"}
    End Sub
End Class
