' A modal dialog lets the user choose a report period, either as a number of recent days or as a
' start and end date range. It checks that choice against a look-back limit that depends on the
' report name before it closes with OK. The constructor stores the report name, list identifier
' and default day count. Load picks a mode from the shared fields useDays, reportStartDate and
' reportEndDate, and ReportMaximumDays fills reportdaysmax. On OK the choice is written back to
' reportdays, useDays, rddok and the date fields. On Cancel useDays and rddok are adjusted without
' any validation.
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging
Imports AppPaths
Partial Public Class ReportDaysDateRangeDialog
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Look-back limit in days. It is 0 until ReportMaximumDays assigns it, and it stays 0 for
    ''' report names that match none of its cases.
    ''' </summary>
    Dim reportdaysmax As Integer
    Dim stractivityname As String = ""
    Dim strguid As String = ""
    ''' <summary>
    ''' Read after the change-log lookup to decide whether today is counted as one extra allowed day
    ''' in days mode.
    ''' </summary>
    Dim blnStatus As Boolean = False
    ''' <summary>
    ''' Loaded into DaysUpDown only when the dialog opens in days mode.
    ''' </summary>
    Dim defaultDays As Integer

#Region "Constructor"
    ''' <summary>
    ''' Stores the arguments before Load runs, so that Load and ReportMaximumDays can use the report
    ''' name and list identifier.
    ''' </summary>
    Public Sub New(ByVal activityname As String, _
                    ByVal localenum As Integer, _
                    ByVal strListguid As String, _
                    ByVal reportCount As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        stractivityname = activityname
        strguid = strListguid
        defaultDays = reportCount
    End Sub
#End Region

#Region "Methods"

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Try
            Dim txtMessage As String
            Dim locString As AppIdentity
            If OptDaysOption.Checked = True Then
                ' Recomputed here because for change-log reports the limit depends on the current
                ' time and on whether the days option is checked.
                ReportMaximumDays()
                If Val(DaysUpDown.Value) > reportdaysmax Then

                    ' Change-log reports get a message that refers to the change-log
                    ' configuration, and other reports get a generic one. "List Transaction" is in
                    ' neither list, so an over-limit value for it falls through to the assignment
                    ' on the next branch and is accepted.
                    If stractivityname <> "List Activity" And _
                    stractivityname <> "List Transaction" And _
                    stractivityname <> "Newly Added Items" And _
                    stractivityname <> "Last Modified Items" And _
                    stractivityname <> "Last Deleted Items" And _
                    stractivityname <> "Site Activity" Then

                        txtMessage = "Please enter a value less than or equal to " + reportdaysmax.ToString() + "."
                        locString = GetAppIdentity()
                        MessageBox.Show(txtMessage, locString.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    ElseIf stractivityname = "Newly Added Items" Or _
                    stractivityname = "Last Modified Items" Or _
                    stractivityname = "Last Deleted Items" Or _
                     stractivityname = "List Activity" Or _
                     stractivityname = "Site Activity" Then

                        txtMessage = "As per the Change Log configuration, " + _
                        stractivityname + " report can be generated for " + _
                        reportdaysmax.ToString() + " days only. Refer Change Log Reports help section for more information."
                        locString = GetAppIdentity()
                        MessageBox.Show(txtMessage, locString.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End If
                    reportdays = Convert.ToInt32(DaysUpDown.Value)
                Else
                    reportdays = Convert.ToInt32(DaysUpDown.Value)
                End If
            ElseIf OptDateRange.Checked = True Then
                Dim startdate As Date = StartDatePicker.Value
                Dim enddate As Date = EndDatePicker.Value
                ' The comparison is strict. With reportdaysmax 30, a start at midnight 30 days
                ' before today equals the bound and passes, while a start 31 days back is
                ' rejected.
                If startdate < DateAdd(DateInterval.Day, -reportdaysmax, Date.Today) Then

                    If stractivityname <> "Newly Added Items" And _
                    stractivityname <> "Last Modified Items" And _
                    stractivityname <> "Last Deleted Items" And _
                    stractivityname <> "List Activity" And _
                     stractivityname <> "Site Activity" Then

                        txtMessage = "StartDate should be greater than " + _
                        CStr(DateAdd(DateInterval.Day, -reportdaysmax, Date.Today))
                        locString = GetAppIdentity()
                        MessageBox.Show(txtMessage, locString.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub


                    Else
                        ' Now.AddDays(...).Date is the same calendar day as the bound that was
                        ' tested above.
                        txtMessage = "As per the Change Log configuration, " + _
                         stractivityname + " report can be generated from " + _
                         CStr(Now.AddDays(-reportdaysmax).Date) + " only. Refer Change Log Reports help section for more information."
                        locString = GetAppIdentity()
                        MessageBox.Show(txtMessage, locString.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                ElseIf startdate > Date.Today Then
                    txtMessage = "StartDate should not exeed Today's date."
                    locString = GetAppIdentity()
                    MessageBox.Show(txtMessage, locString.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' The end date is checked against the same lower bound and against today,
                ' independently of the start date.
                If enddate < DateAdd(DateInterval.Day, -reportdaysmax, Date.Today) Then
                    txtMessage = "EndDate should be greater than " + _
                     CStr(DateAdd(DateInterval.Day, -reportdaysmax, Date.Today))
                    locString = GetAppIdentity()
                    MessageBox.Show(txtMessage, locString.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf enddate > Date.Today Then
                    txtMessage = "EndDate should not exceed Today's date."
                    locString = GetAppIdentity()
                    MessageBox.Show(txtMessage, locString.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            ' rddok records that the dialog was confirmed, and useDays records which mode was
            ' confirmed.
            useDays = OptDaysOption.Checked
            rddok = True
            If useDays = True Then
                reportStartDate = Nothing         'start date is set in case of reportdaterangedlg
                reportEndDate = Nothing         'end date is set in case of reportdaterangedlg
            Else
                ' In date-range mode the chosen dates stay in the pickers, where the StartDate and
                ' EndDate properties read them. The day count is set to a fixed 7.
                reportdays = 7
            End If
            ' A ShowDialog caller sees OK only on this path. Cancel and the validation exits never
            ' set DialogResult.
            DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' Failures are only logged. The dialog stays open and shows no message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportdaysAndDateRangeDlg", "cmdOK_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This also runs when the option is cleared, because CheckedChanged fires in both directions.
    ''' </summary>
    Private Sub OptDaysOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptDaysOption.CheckedChanged
        DaysPanel.Enabled = True
        DateRangePanel.Enabled = False
    End Sub

    Private Sub OptDateRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptDateRange.CheckedChanged
        Try
            DaysPanel.Enabled = False
            DateRangePanel.Enabled = True

            ' Checking this option always resets the pickers to the last seven days, which
            ' overwrites any earlier values.
            StartDatePicker.Value = DateAdd(DateInterval.Day, -7, Date.Today)
            EndDatePicker.Value = Date.Today()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportdaysAndDateRangeDlg", "OptDateRange_CheckedChanged()", ex.Message)
        End Try
    End Sub

    Private Sub ReportDaysDateRangeDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If useDays = True Then
            'Preparing the dlg to list last N days
            OptDaysOption.Checked = True
            ' NumericUpDown throws if defaultDays lies outside its Minimum and Maximum, and Load
            ' has no handler for that.
            DaysUpDown.Value = defaultDays
        Else
            'Preparing the dlg to list data in a date range
            OptDateRange.Checked = True
            ' These assignments must come after checking OptDateRange, because its CheckedChanged
            ' handler has already reset both pickers to the last seven days.
            StartDatePicker.Value = reportStartDate
            EndDatePicker.Value = reportEndDate
        End If
        ' This runs after the mode is set, because the change-log branch adds a day only when the
        ' days option is checked.
        ReportMaximumDays()

        If DaysUpDown.CanFocus Then
            DaysUpDown.Focus()
        End If
    End Sub

    Private Sub ReportMaximumDays()
        Try

            ' Matching is exact and case-sensitive. Audit names written with a dash and with a
            ' hyphen are therefore separate cases and are listed separately.
            Select Case stractivityname
                Case "Site User Logon", "Checked Out Documents (Library only)", "List Hits", "List Visits"
                    reportdaysmax = 30
                    Exit Sub
                Case "Audit – Visited Items", "Audit – Updated Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed"
                    reportdaysmax = 90
                    Exit Sub
                Case "List Workflow Settings", "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled"
                    reportdaysmax = 90
                    Exit Sub
                Case "Audit - Page Visits", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted"
                    reportdaysmax = 90
                    Exit Sub
                Case "Page Visits"
                    reportdaysmax = 1000
                    Exit Sub
                Case "Last Deleted Items", "Newly Added Items", "Last Modified Items", "List Activity", "Site Activity"
                    Dim limitationDate As Date
                    Dim minDate As Date
                    DatabaseHelper.GetChangeLogLimitationDate(strguid, limitationDate, blnStatus, True, minDate)
                    ' TimeSpan.Days truncates. If minDate is 10.5 days before now, this gives 10,
                    ' and in days mode with blnStatus True it becomes 11.
                    reportdaysmax = Now.Subtract(minDate).Days
                    ' Adding 1 if the last crawl date falls within today's date. So that today's date will be included for report generation.
                    If OptDaysOption.Checked = True Then
                        If blnStatus = True Then
                            reportdaysmax = reportdaysmax + 1
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' On failure reportdaysmax keeps whatever value it held before the call.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReportdaysAndDateRangeDlg", "GetReportMaximumDays()", ex.Message)
        End Try
    End Sub


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ' With no stored start date, or when already in days mode, the dialog stays in days mode.
        ' Otherwise rddok is set so that the previously confirmed date range stays in effect.
        If reportStartDate = Nothing Or useDays = True Then
            useDays = True
        Else
            rddok = True
            useDays = False
        End If
        Me.Close()
    End Sub
#End Region

#Region "Properties"
    Public Property EndDate() As System.DateTime
        Get
            ' Returns the picker's current value. The setter below ignores what is assigned to it.
            Return EndDatePicker.Value
        End Get
        Set(ByVal value As System.DateTime)
        End Set
    End Property

    Public Property StartDate() As System.DateTime
        Get
            Return StartDatePicker.Value
        End Get
        Set(ByVal value As System.DateTime)
        End Set
    End Property

    Public Property Days() As Integer
        Get
            ' The control's Decimal value is converted to Integer when it is assigned here.
            Dim dayCount As Integer = DaysUpDown.Value
            Return dayCount
        End Get
        Set(ByVal value As Integer)
            ' Assigning a value outside the control's Minimum and Maximum throws.
            DaysUpDown.Value = value
        End Set
    End Property
#End Region

End Class
