''' <summary>
''' Gas mixture view. Nothing shows it yet: it holds the mixture's device rows that
''' Process_F_Message and Process_S_Message read, one row for each of the 64 devices, row i
''' standing for device number i + 1 and showing its flow as a share of its maximum flow.
''' </summary>
Public Class Mixture : Inherits Form

    Friend MixtureConfLoaded As Boolean = False
    Friend MixDevInd As Integer
    Friend numDevNum(63) As NumericUpDown
    Friend lblMaxFlow(63) As Label
    Friend lblCurFlowRate(63) As Label

    Public Sub New()
        For i As Integer = 0 To 63
            numDevNum(i) = New NumericUpDown
            numDevNum(i).Minimum = 1
            numDevNum(i).Maximum = 64
            numDevNum(i).Value = i + 1
            lblMaxFlow(i) = New Label
            lblCurFlowRate(i) = New Label
        Next
    End Sub
End Class
