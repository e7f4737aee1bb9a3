Partial Public Class ComPorts

    ''' <summary>
    ''' Splits a reply "HEADER:f1,f2,..." into its fields. Returns Nothing, after a console
    ''' message, when the ":" or the header is wrong or a field is missing or empty. The last field
    ''' is the whole rest of the reply, commas included, as in the other parsers.
    ''' </summary>
    Private Function GetReplyFields(ByVal Reply As String, ByVal Header As String, ByVal FieldCount As Integer) As String()
        Dim Delim As Integer = InStr(Reply, ":")
        Dim Fields() As String
        If Delim = 0 Then
            Console.WriteLine("Delimiter ':' is missing")
            Return Nothing
        End If
        If Left(Reply, Delim - 1) <> Header Then
            Console.WriteLine("Command is not: " & Header)
            Return Nothing
        End If
        Fields = Mid(Reply, Delim + 1).Split(New Char() {","c}, FieldCount)
        For Index As Integer = 0 To FieldCount - 1
            If Index >= Fields.Length OrElse Len(Fields(Index)) = 0 Then
                Console.WriteLine("Argument#" & (Index + 1) & " is missing")
                Return Nothing
            End If
        Next
        Return Fields
    End Function

    ''' <summary>
    ''' Device function reply "DF:M" (meter) or "DF:C" (controller), to "df" and "df,M|C".
    ''' </summary>
    Friend Function Process_DF_Message(ByVal Reply As String) As Boolean
        Dim Fields() As String = GetReplyFields(Reply, "DF", 1)
        If Fields Is Nothing Then Return False
        allGiDevices(MainForm.CurDevInd).DeviceFunction = Fields(0)
        If Not (FUC_Panel.panelInstance Is Nothing) Then
            ' As in FUC_Panel, the set point box is editable only for a controller.
            If Fields(0) = "M" Then
                FUC_Panel.GetInstance.RadioButton1.Checked = True
                FUC_Panel.GetInstance.TextBox3P.Enabled = False
            Else
                FUC_Panel.GetInstance.RadioButton2.Checked = True
                FUC_Panel.GetInstance.TextBox3P.Enabled = True
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Customer linearizer reply "SCL:E" or "SCL:D", to "sc,l" and "sc,l,E|D".
    ''' </summary>
    Friend Function Process_SC_Message(ByVal Reply As String) As Boolean
        Dim Fields() As String = GetReplyFields(Reply, "SCL", 1)
        If Fields Is Nothing Then Return False
        allGiDevices(MainForm.CurDevInd).PWM_FlowLinearizer = Fields(0)
        Return True
    End Function

    ''' <summary>
    ''' Pulse output reply "PO:mode,start flow,units per pulse,active time", to "p".
    ''' </summary>
    Friend Function Process_P_Message(ByVal Reply As String) As Boolean
        Dim Fields() As String = GetReplyFields(Reply, "PO", 4)
        If Fields Is Nothing Then Return False
        allGiDevices(MainForm.CurDevInd).POMode = Fields(0)
        allGiDevices(MainForm.CurDevInd).POStartFlow = Fields(1)
        allGiDevices(MainForm.CurDevInd).POUnitPerPulse = Fields(2)
        allGiDevices(MainForm.CurDevInd).POActiveTime = Fields(3)
        Return True
    End Function

    ''' <summary>
    ''' Digital outputs reply "DO:output 1,output 2", to "o".
    ''' </summary>
    Friend Function Process_O_Message(ByVal Reply As String) As Boolean
        Dim Fields() As String = GetReplyFields(Reply, "DO", 2)
        If Fields Is Nothing Then Return False
        allGiDevices(MainForm.CurDevInd).DigOptOut1 = Fields(0)
        allGiDevices(MainForm.CurDevInd).DigOptOut2 = Fields(1)
        Return True
    End Function

    ''' <summary>
    ''' Fluid density at standard conditions reply "FDR:density", to "d".
    ''' </summary>
    Friend Function Process_FD_Message(ByVal Reply As String) As Boolean
        Dim Fields() As String = GetReplyFields(Reply, "FDR", 1)
        If Fields Is Nothing Then Return False
        allGiDevices(MainForm.CurDevInd).FD_at_STD = Fields(0)
        Return True
    End Function

    ''' <summary>
    ''' Flowing fluid reply "FPR:type,index", to "fp".
    ''' </summary>
    Friend Function Process_FP_Message(ByVal Reply As String) As Boolean
        Dim Fields() As String = GetReplyFields(Reply, "FPR", 2)
        If Fields Is Nothing Then Return False
        allGiDevices(MainForm.CurDevInd).FF_Type = Fields(0)
        allGiDevices(MainForm.CurDevInd).FF_Index = Fields(1)
        Return True
    End Function

    ''' <summary>
    ''' K-factor reply "KF:mode,internal index,user defined value", to "k".
    ''' </summary>
    Friend Function Process_K_Message(ByVal Reply As String) As Boolean
        Dim Fields() As String = GetReplyFields(Reply, "KF", 3)
        If Fields Is Nothing Then Return False
        allGiDevices(MainForm.CurDevInd).KfactorMode = Fields(0)
        allGiDevices(MainForm.CurDevInd).KFInternalIndex = Fields(1)
        allGiDevices(MainForm.CurDevInd).KFUserDefindVal = Fields(2)
        Return True
    End Function

    ''' <summary>
    ''' Other gas reply "OG:density mode,Gr,G,CT,CP,CZ,MW", to "og".
    ''' </summary>
    Friend Function Process_OG_Message(ByVal Reply As String) As Boolean
        Dim Fields() As String = GetReplyFields(Reply, "OG", 7)
        If Fields Is Nothing Then Return False
        allGiDevices(MainForm.CurDevInd).OG_DensityMode = Fields(0)
        allGiDevices(MainForm.CurDevInd).OG_Gr = Fields(1)
        allGiDevices(MainForm.CurDevInd).OG_G = Fields(2)
        allGiDevices(MainForm.CurDevInd).OG_CT = Fields(3)
        allGiDevices(MainForm.CurDevInd).OG_CP = Fields(4)
        allGiDevices(MainForm.CurDevInd).OG_CZ = Fields(5)
        allGiDevices(MainForm.CurDevInd).OG_MW = Fields(6)
        Return True
    End Function
End Class
