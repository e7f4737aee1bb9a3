''' <summary>
''' Totalizer #2: the same settings and reading as Total1Panel, read from "t,2,s" and "t,2,r".
''' </summary>
Public Class Total2Panel : Inherits Total1Panel

    Public Shared Shadows panelInstance As Total2Panel

    Public Shared Shadows Function GetInstance() As Total2Panel
        If (panelInstance Is Nothing) Then panelInstance = New Total2Panel()
        Return panelInstance
    End Function

    Public Sub New()
        MyBase.New(2)
    End Sub
End Class
