' Reads a device's events log one index at a time through the serial command queue, then saves it
' to a file or prints it. When the form loads it queues "sl,s" and "mr,1". The load button takes
' the start index from NumericUpDown1 and starts Timer1. Each tick queues one "sl,r,<index>"
' request until EL_Index passes NumericUpDown2's end index; then EL_Loaded is set and save and
' print are enabled. Saving writes that index range of the shared allELRecords array as
' tab-separated lines, and printing pages TextBox1's text.
Imports System.IO

Public Class EL_FromEE

    Friend Structure EventsLogInfo
        Friend EventIndex As String
        Friend EL_Date As String
        Friend EL_Time As String
        Friend EventCode As String
        Friend EventDescription As String
    End Structure
    ''' <summary>
    ''' Slots 0 to 512 are shared by every instance of the form, and save indexes them directly by
    ''' event index.
    ''' </summary>
    Friend Shared allELRecords(512) As EventsLogInfo
    Public EL_Active As Boolean = False
    Public EL_Loaded As Boolean = False
    ''' <summary>
    ''' Holds the next index to request. Once a load finishes it sits one past the end index.
    ''' </summary>
    Friend EL_Index As Integer
    ''' <summary>
    ''' Holds the first index of the latest load, which together with EL_Index bounds the lines that
    ''' save writes.
    ''' </summary>
    Friend EL_Start_Index As Integer

    ''' <summary>
    ''' Save and print stay disabled here until a load has completed.
    ''' </summary>
    Private Sub EL_FromEE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EL_Active = True 'lets other objects know that we display stuff here.
        NumericUpDown1.Value = 0
        Label3.Text = ""
        TextBox1.Text = ""
        ProgressBar1.Visible = False
        Button1.Enabled = False
        Button4.Enabled = False
        ComPorts.SendComandToTxQueue("sl,s")
        ComPorts.SendComandToTxQueue("mr,1")
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the fields and array contents survive. Stopping Timer1 abandons
    ''' any load in progress, and EL_Loaded keeps its value.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        EL_Active = False
        Timer1.Enabled = False
        ProgressBar1.Visible = False
        Label3.Text = ""
        Button3.Enabled = True
        Button1.Enabled = False
        GroupBox1.Enabled = True
        Button4.Enabled = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Always returns True, and the real reading happens in Timer1_Tick. The bar runs from 1 to
    ''' end+1 with one step per request, so it matches the number of ticks.
    ''' </summary>
    Private Function LoadEEtoArray() As Boolean
        LoadEEtoArray = True
        EL_Loaded = False
        TextBox1.Text = ""
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = CInt(NumericUpDown2.Value) + 1
        ProgressBar1.Value = 1
        ProgressBar1.Step = 1
        Label3.Visible = True
        Label3.Text = "0 %"

        EL_Index = CInt(NumericUpDown1.Value)
        EL_Start_Index = EL_Index
        ' A load of 200 indexes at 125 ms per request takes about 25 seconds.
        Timer1.Interval = 125
        Timer1.Enabled = True
        Timer1.Start()
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Button3.Enabled = False
        Button1.Enabled = False
        GroupBox1.Enabled = False
        LoadEEtoArray()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped first and restarted only when another request is due, so requests
        ' stay one interval apart and no tick overlaps a running handler.
        Timer1.Stop()

        ' The end index is inclusive, so start 0 and end 3 sends four requests and the fifth tick
        ' finishes. If start is above end, the first tick finishes at once and nothing is
        ' requested.
        If EL_Index <= CInt(NumericUpDown2.Value) Then
            Dim Percent As Integer
            ' The percentage is the current index over the number of indexes up to the end index,
            ' so a range that starts above zero does not begin at 0 %. For example, index 50 with
            ' end index 200 shows 25 %.
            Percent = CInt(CDbl(EL_Index / (NumericUpDown2.Value + 1)) * 100.0)
            Label3.Text = Percent & " %"
            'here send request for events msg and increment index for EL mem
            ComPorts.SendComandToTxQueue("sl,r," & EL_Index)
            EL_Index = EL_Index + 1
            'start timer
            ProgressBar1.PerformStep()
            Timer1.Start()
        Else
            Timer1.Enabled = False
            ProgressBar1.Visible = False
            Label3.Text = ""
            Button3.Enabled = True
            Button1.Enabled = True
            Button4.Enabled = True
            GroupBox1.Enabled = True
            ' This is the only place that marks the log as loaded, and save and print test this
            ' flag.
            EL_Loaded = True
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Declare local variables.
        Dim MsgStr As String
        Dim ExptName As String
        Dim delimStr As String = "/"
        Dim myStream As Stream
        Dim Ind As Integer
        Dim aStreamWriter As StreamWriter
        Dim saveFileDialog1 As New SaveFileDialog()

        If EL_Loaded Then
            'If data loded show save dialog to save to file
            saveFileDialog1.Filter = "Vortex Events Log Files (*.VEL)|*.vel|All Files (*.*)|*.*"
            saveFileDialog1.FilterIndex = 1
            saveFileDialog1.RestoreDirectory = True

            ' The default file name uses the date and time of the record at the start index, with
            ' "/" and ":" replaced by "-" so they can appear in a file name, for example
            ' "12/05/21" becomes "12-05-21".
            MsgStr = allELRecords(Val(NumericUpDown1.Value)).EL_Date
            Ind = InStr(MsgStr, delimStr)
            Do While Ind <> 0
                MsgStr = Microsoft.VisualBasic.Left(MsgStr, Ind - 1) & "-" & Mid(MsgStr, Ind + 1)
                Ind = InStr(MsgStr, delimStr)
            Loop
            ExptName = MsgStr

            delimStr = ":"
            MsgStr = allELRecords(Val(NumericUpDown1.Value)).EL_Time
            Ind = InStr(MsgStr, delimStr)
            Do While Ind <> 0
                MsgStr = Microsoft.VisualBasic.Left(MsgStr, Ind - 1) & "-" & Mid(MsgStr, Ind + 1)
                Ind = InStr(MsgStr, delimStr)
            Loop

            ' Joins the current device's serial number, the date and the time with underscores.
            saveFileDialog1.FileName = ComPorts.allGiDevices(MainForm.CurDevInd).SerialNumber & "_" & ExptName & "_" & MsgStr
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                'Also only write when we have DIALOG RESULT
                myStream = saveFileDialog1.OpenFile()
                If (myStream IsNot Nothing) Then
                    ' Code to write the stream goes here.
                    aStreamWriter = New StreamWriter(myStream)
                    Try
                        ' EL_Index has gone one past the end index once the load is done.
                        For SourceI As Integer = EL_Start_Index To EL_Index - 1
                            aStreamWriter.WriteLine(allELRecords(SourceI).EventIndex & vbTab & allELRecords(SourceI).EL_Date & vbTab & allELRecords(SourceI).EL_Time & vbTab & allELRecords(SourceI).EventCode & vbTab & allELRecords(SourceI).EventDescription)
                        Next
                        aStreamWriter.Close()
                    Finally
                        If (aStreamWriter IsNot Nothing) Then aStreamWriter.Dispose()
                    End Try

                    ' The underlying stream is closed separately after the writer.
                    myStream.Close()
                    MessageBox.Show("Meter Events Log content has been Saved." & vbCrLf & "Click [OK] to continue.", "System Monitor")
                End If
            Else
                'user press cancel, so do not do anything.
            End If

        Else
            MessageBox.Show("Meter Events Log content have not been Loaded from EEPROM!" & vbCrLf & "Please try again! Click [OK] to continue.", "System Monitor")
        End If

    End Sub

    ''' <summary>
    ''' Keeps the text not yet printed between PrintPage calls.
    ''' </summary>
    Private StringToPrint As String

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim font As Font = TextBox1.Font
        Dim rectPrintingArea As New RectangleF(e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, e.MarginBounds.Height)
        Dim fmt As New Drawing.StringFormat()
        ' The measuring height is one text line shorter than the margin area, so the measured text
        ' fits inside the drawing rectangle.
        Dim rectMeasureArea As New SizeF(e.MarginBounds.Width, e.MarginBounds.Height - font.GetHeight(e.Graphics))
        Dim fit, charFit As Integer
        Dim printLine As String
        ' Four tab stops each 100 units apart line up the tab-separated columns.
        Dim tabs(3) As Single
        tabs(0) = 100
        tabs(1) = 100
        tabs(2) = 100
        tabs(3) = 100

        fmt.Trimming = StringTrimming.Word
        fmt.SetTabStops(0.0F, tabs)
        ' Sets fit to the number of characters that fit on this page.
        e.Graphics.MeasureString(StringToPrint, font, rectMeasureArea, fmt, fit, charFit)
        printLine = StringToPrint.Substring(0, fit)
        e.Graphics.DrawString(printLine, font, System.Drawing.Brushes.Black, rectPrintingArea, fmt)
        ' The rest is kept for the next page, and HasMorePages makes the print system call
        ' PrintPage again.
        If fit < StringToPrint.Length Then
            StringToPrint = StringToPrint.Substring(fit)
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If EL_Loaded Then
            ' Takes a snapshot of the text box so later edits don't change a print already under
            ' way.
            StringToPrint = TextBox1.Text
            PrintDocument1.Print()
        End If
    End Sub
End Class
