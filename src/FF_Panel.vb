''' <summary>
''' Flowing fluid settings. Nothing opens it yet: it holds only the controls that the reply parsers write.
''' </summary>
Public Class FF_Panel : Inherits TaskPanelBase

    Public Shared panelInstance As FF_Panel

End Class
