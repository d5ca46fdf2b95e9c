''' <summary>
''' Lets the user pick a start and an end month from the month list in AuditHelpers.SessionState,
''' and accepts the pair only when the two are in order. On load, both combo boxes are filled from
''' ReportMonths: the end box in list order and the start box in reverse, each skipping the "Total
''' Hits" entry. If SessionState already holds StartMonth and EndMonth, those are shown, swapped
''' where needed so the later one sits in the end box. Otherwise, defaults are chosen by index. The
''' OK handler maps both choices back to ReportMonths positions and sets DialogResult only when the
''' start position is at or after the end position.
''' </summary>
Public Class MonthRangeDialog
    Private startMonth As String
    Private endMonth As String

    ' Initialize the start and end month
    Public Sub New(ByVal start_month As String, ByVal end_month As String)
        InitializeComponent()
        Me.startMonth = start_month
        Me.endMonth = end_month
    End Sub

    ' Add the available months to the start and end month lists.
    Private Sub MonthRangeDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            StartMonthCombo.Items.Clear()
            EndMonthCombo.Items.Clear()
            Dim currentIndex As Integer = 0
            Dim monthYear As String = ""
            ' Each pass i adds item Count-1-i to the start box and item i to the end box, so a
            ' list A, B, C gives a start box of C, B, A and an end box of A, B, C.
            While currentIndex <= AuditHelpers.SessionState.ReportMonths.Count - 1
                monthYear = ""
                monthYear = CType(AuditHelpers.SessionState.ReportMonths(AuditHelpers.SessionState.ReportMonths.Count - (currentIndex + 1)), String)
                If monthYear <> "Total Hits" Then
                    StartMonthCombo.Items.Add(monthYear)
                End If
                monthYear = ""
                monthYear = CType(AuditHelpers.SessionState.ReportMonths(currentIndex), String)
                If monthYear <> "Total Hits" Then
                    EndMonthCombo.Items.Add(monthYear)
                End If
                currentIndex = currentIndex + 1
            End While
            ' Stored settings take priority over the defaults, and the early return keeps the
            ' index assignments below from overwriting them.
            If AuditHelpers.SessionState.StartMonth <> "" AndAlso AuditHelpers.SessionState.EndMonth <> "" Then
                DisplayStartAndEndMonthsForSTSReports()
                Return
            End If
            If AuditHelpers.SessionState.ReportMonths.Count > 0 Then
                ' With 20 months and no "Total Hits" entry, start index 8 maps back to
                ' ReportMonths(11), eleven entries after the end default at ReportMonths(0). Fewer
                ' than 12 months clamps the index to 0.
                StartMonthCombo.SelectedIndex = Math.Max(0, AuditHelpers.SessionState.ReportMonths.Count - 12)
            End If
            ' If the list is empty, the end box has no item 0, and the resulting exception goes to
            ' the Catch below.
            EndMonthCombo.SelectedIndex = 0
        Catch ex As System.Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CommonFunctions", "STSReportMonthSelectionDialog_Load()", ex.Message)
        End Try
    End Sub

    ' Check whether start month is lesser or equal to end month.
    ' If yes close the dialog OK by setting the DialogResult to OK.
    ' Else display dialog with message. 
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Positions are looked up in ReportMonths rather than in the combo boxes, so the reversed
        ' order and the skipped entry do not matter here. An empty selection gives -1 and shows
        ' the message.
        Dim startIndex As Integer = AuditHelpers.SessionState.ReportMonths.IndexOf(StartMonthCombo.SelectedItem)
        Dim endIndex As Integer = AuditHelpers.SessionState.ReportMonths.IndexOf(EndMonthCombo.SelectedItem)
        If startIndex >= 0 AndAlso endIndex >= 0 AndAlso startIndex >= endIndex Then
            ' Setting DialogResult on a modally shown form closes it and returns OK to the caller.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show("Start month should be less than End month.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ' Assign start month and end month based on the stored settings. 
    Private Sub DisplayStartAndEndMonthsForSTSReports()
        Try
            Dim startMonthName As String = ""
            Dim endMonthName As String = ""

            ' Characters from position 4 onward are parsed as numbers and compared first. A
            ' non-numeric tail throws, which is logged and leaves both boxes unchanged.
            Dim startMonthInDigit As Integer = CInt(AuditHelpers.SessionState.StartMonth.Substring(4))
            Dim endMonthInDigit As Integer = CInt(AuditHelpers.SessionState.EndMonth.Substring(4))

            ' The larger number goes to the end box, so stored values saved in the wrong order are
            ' shown swapped.
            If startMonthInDigit > endMonthInDigit Then
                EndMonthCombo.Text = AuditHelpers.SessionState.StartMonth
                StartMonthCombo.Text = AuditHelpers.SessionState.EndMonth
            Else
                ' When the numbers tie, the first three characters decide. For example, "Oct" (10)
                ' against "Feb" (2) puts the "Oct" value in the end box.
                If startMonthInDigit = endMonthInDigit Then
                    startMonthName = AuditHelpers.SessionState.StartMonth.Substring(0, 3)
                    endMonthName = AuditHelpers.SessionState.EndMonth.Substring(0, 3)
                    Dim startMonthIndex As Integer = GetMonthName(startMonthName)
                    Dim endMonthIndex As Integer = GetMonthName(endMonthName)
                    If startMonthIndex > endMonthIndex Then
                        EndMonthCombo.Text = AuditHelpers.SessionState.StartMonth
                        StartMonthCombo.Text = AuditHelpers.SessionState.EndMonth
                    Else
                        EndMonthCombo.Text = AuditHelpers.SessionState.EndMonth
                        StartMonthCombo.Text = AuditHelpers.SessionState.StartMonth
                    End If
                Else
                    EndMonthCombo.Text = AuditHelpers.SessionState.EndMonth
                    StartMonthCombo.Text = AuditHelpers.SessionState.StartMonth
                End If
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ListForm", "DisplayStartAndEndMonthsForSTSReports()", ex.Message)
        End Try
    End Sub

    ' Convert the month name in string to the number of that month.
    Private Function GetMonthName(ByVal month As String) As Integer
        Dim monthInString As Integer = 0
        Try
            ' Matching is exact and case-sensitive, so any other text, such as "jan", falls
            ' through and returns 0.
            Select Case month
                Case "Jan"
                    monthInString = 1
                Case "Feb"
                    monthInString = 2
                Case "Mar"
                    monthInString = 3
                Case "Apr"
                    monthInString = 4
                Case "May"
                    monthInString = 5
                Case "Jun"
                    monthInString = 6
                Case "Jul"
                    monthInString = 7
                Case "Aug"
                    monthInString = 8
                Case "Sep"
                    monthInString = 9
                Case "Oct"
                    monthInString = 10
                Case "Nov"
                    monthInString = 11
                Case "Dec"
                    monthInString = 12
            End Select
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CommonFunctions", "GetMonthName()", ex.Message)
        End Try
        Return monthInString
    End Function

End Class
