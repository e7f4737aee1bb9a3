''' <summary>
''' Configuration export. Nothing shows it yet: it holds only what Process_MR_Message writes while
''' EE_Export_Active is set, the register addresses up to 163 and their values.
''' </summary>
Public Class CF_Export : Inherits Form

    Friend EE_Export_Active As Boolean = False
    Friend myIndex(163) As String
    Friend myValue(163) As String
    Friend Timer2 As New Timer
End Class
