' Runs scheduled report tasks against SharePoint. For each task it turns the stored report name,
' criteria and grouping into a SQL query, reads the result into a DataTable, and then e-mails,
' exports, publishes to a document library and prints it as CurrentSettings directs. The caller
' passes a sequence number to ExportReport2, which uses it as an index into ScheduledTasks.
' Run-wide state sits in module fields that must be set before each call: CurrentSettings,
' TaskName, CurrentRunId, IsRunNow, the alternate-source fields and RunWarnings. Query text comes
' from BuildExportQuery or the monthly-usage builders, with criteria lines turned into SQL by
' ProcessCriteriaString and ParseCriteriaString. File names come from GetReportFileName and
' BuildReportName, and each task ends in an ExportedReport record that DumpExportedReportDetails
' adds and the schedule form shows.
#Region " Imports "

Imports System.IO
Imports System.IO.Packaging
Imports Pelvera.Office.Application.Logging
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration

#End Region

''' <summary>
''' Every member is shared module state, so one task's settings, counters and warnings stay visible
''' to every method until something resets them; calls for one run must not interleave with another.
''' </summary>
Module ScheduleJobs

    ''' <summary>
    ''' One scheduled report entry. ExportReport2 and the query builders read it by index from
    ''' ScheduledTasks, using the same sequence number throughout one task.
    ''' </summary>
    Public Structure ScheduledTask

        Public ReportName As String
        Public ReportUrl As String
        Public ReportScope As String
        ''' <summary>
        ''' Compared with the literal "Not Applicable" in ExportReport2. Only List-scope reports
        ''' with any other value pass a template to the mail call and to the &lt;List Template&gt;
        ''' header placeholder.
        ''' </summary>
        Public ListTemplate As String
        ''' <summary>
        ''' Holds CRLF-separated criteria lines, each parsed by ParseCriteriaString. An empty or
        ''' blank value means no condition is added, and an empty result then raises no "no data"
        ''' warning.
        ''' </summary>
        Public Criteria As String
        ''' <summary>
        ''' BuildExportQuery moves this field to the front of the select list; when the name occurs
        ''' in that list, the query is grouped by every selected column.
        ''' </summary>
        Public GroupByColumn As String
        ''' <summary>
        ''' For CAML-based sources a positive value becomes the "Last N days" header text, for
        ''' example 7 gives "Last 7 days"; zero or less shows "Not applicable".
        ''' </summary>
        Public DaysRange As Integer

        ''' <summary>
        ''' The parameter names differ from the fields they fill: eventID goes to ReportName,
        ''' SiteListName to ListTemplate, CriteriaString to Criteria, DateDiff to GroupByColumn and
        ''' DateDiffValue to DaysRange.
        ''' </summary>
        Public Sub New(ByVal eventID As String, ByVal URL As String, ByVal Scope As String, ByVal SiteListName As String, ByVal CriteriaString As String, ByVal DateDiff As String, ByVal DateDiffValue As Integer)

            Me.ReportName = eventID
            Me.ReportUrl = URL
            Me.ReportScope = Scope
            Me.ListTemplate = SiteListName
            Me.Criteria = CriteriaString
            Me.GroupByColumn = DateDiff
            Me.DaysRange = DateDiffValue

        End Sub
    End Structure

    ''' <summary>
    ''' Delivery settings for the report now being run, held in CurrentSettings. Its format fields
    ''' carry display names, which GetExportFormat, GetPublishFormat and GetAttachmentFormat map to
    ''' file extensions.
    ''' </summary>
    Public Structure ReportSettings
        Public ReportName As String
        Public ReportTypeName As String
        Public ExportFolder As String
        Public ExportFormatName As String
        Public PublishFolder As String
        Public PublishFormatName As String
        ''' <summary>
        ''' Used as the edit action when publishing. UploadFiletoLibrary accepts "Overwrite",
        ''' "Create a new version" and "Do not overwrite"; with any other value an existing file is
        ''' left alone and the run gets PublishFailedNote.
        ''' </summary>
        Public PublishOwner As String
        Public PrinterName As String
        ''' <summary>
        ''' With "Single File", BuildReportName returns the scope plus the report name; any other
        ''' value builds the name from FileNamePattern.
        ''' </summary>
        Public ExportMode As String
        ''' <summary>
        ''' Holds space-separated tokens such as &lt;ReportName&gt;, &lt;SiteName&gt;,
        ''' &lt;ListName&gt;, &lt;ParentSiteName&gt;, &lt;WebApplicationName&gt; and
        ''' &lt;DateandTimeStamp&gt;, filled in by BuildReportName.
        ''' </summary>
        Public FileNamePattern As String
        ''' <summary>
        ''' Holds CR-separated "Name: Value" lines whose values may contain placeholders such as
        ''' &lt;Report Name&gt; or &lt;Number of records&gt;. Every line must contain ": ",
        ''' otherwise ExportReport2 throws for the task.
        ''' </summary>
        Public ReportHeaders As String
        Public IsLandscape As Boolean
        Public PrintCopies As Integer
        ''' <summary>
        ''' Every margin is divided by 100 just before printing, so a stored 75 reaches the printer
        ''' call as 0.75.
        ''' </summary>
        Public LeftMargin As Decimal
        Public RightMargin As Decimal
        Public PaperSize As String
        Public TopMargin As Decimal
        Public BottomMargin As Decimal
        Public HeaderMargin As Decimal
        Public FooterMargin As Decimal
        Public EmailTo As String
        Public EmailCc As String
        Public EmailRecipients As String
        Public EmailSubject As String
        Public SenderAddress As String
        Public EmailAttachmentName As String
        Public AttachmentFormatName As String
        Public IsEmailEnabled As Boolean

        ''' <summary>
        ''' Arguments are copied one for one into the fields of the same name; nothing is checked or
        ''' defaulted here.
        ''' </summary>
        Public Sub New(ByVal reportName As String, ByVal reportTypeName As String, ByVal exportFolder As String, ByVal exportFormatName As String, ByVal publishFolder As String, ByVal publishFormatName As String, ByVal publishOwner As String, ByVal printerName As String, ByVal exportMode As String, ByVal fileNamePattern As String, ByVal reportHeaders As String, ByVal isLandscape As Boolean, ByVal printCopies As Integer, ByVal leftMargin As Decimal, ByVal rightMargin As Decimal, ByVal paperSize As String, ByVal topMargin As Decimal, ByVal bottomMargin As Decimal, ByVal headerMargin As Decimal, ByVal footerMargin As Decimal, ByVal emailTo As String, ByVal emailCc As String, ByVal emailRecipients As String, ByVal emailSubject As String, ByVal senderAddress As String, ByVal emailAttachmentName As String, ByVal attachmentFormatName As String, ByVal isEmailEnabled As Boolean)

            Me.ReportName = reportName

            Me.ReportTypeName = reportTypeName

            Me.ExportFolder = exportFolder
            Me.ExportFormatName = exportFormatName

            Me.PublishFolder = publishFolder
            Me.PublishFormatName = publishFormatName

            Me.PublishOwner = publishOwner
            Me.PrinterName = printerName

            Me.ExportMode = exportMode

            Me.FileNamePattern = fileNamePattern
            Me.ReportHeaders = reportHeaders

            Me.IsLandscape = isLandscape
            Me.PrintCopies = printCopies

            Me.LeftMargin = leftMargin
            Me.RightMargin = rightMargin
            Me.PaperSize = paperSize
            Me.TopMargin = topMargin
            Me.BottomMargin = bottomMargin
            Me.HeaderMargin = headerMargin

            Me.FooterMargin = footerMargin

            Me.EmailTo = emailTo
            Me.EmailCc = emailCc
            Me.EmailRecipients = emailRecipients
            Me.EmailSubject = emailSubject
            Me.SenderAddress = senderAddress
            Me.EmailAttachmentName = emailAttachmentName
            Me.AttachmentFormatName = attachmentFormatName
            Me.IsEmailEnabled = isEmailEnabled

        End Sub
    End Structure

    ''' <summary>
    ''' Summary of one finished task, built by DumpExportedReportDetails and appended to
    ''' ExportedReportRecords. Unlike ScheduledTask, it also carries the resolved export and publish
    ''' paths, the log file and the warnings text.
    ''' </summary>
    Public Structure ExportedReport

        Public ReportName As String
        Public ReportUrl As String
        Public ReportScope As String
        Public ListTemplate As String
        Public Criteria As String
        Public GroupByColumn As String
        Public DaysRange As Integer
        Public ExportPath As String
        Public ExportFormat As String
        Public PublishPath As String
        Public PublishFormat As String
        Public PublishOption As String
        Public PrinterName As String
        Public LogFilePath As String
        Public RunMessage As String
        Public EmailRecipients As String
        Public AttachmentFormat As String

        ''' <summary>
        ''' The arguments fill the fields in field order, from ReportName to AttachmentFormat.
        ''' </summary>
        Public Sub New(ByVal reportName As String, ByVal reportUrl As String, ByVal scope As String, ByVal listTemplate As String, ByVal criteriaString As String, ByVal groupByColumn As String, ByVal daysRange As Integer, ByVal exportPath As String, ByVal exportFormat As String, ByVal publishPath As String, ByVal publishFormat As String, ByVal publishOption As String, ByVal printerName As String, ByVal logFilePath As String, ByVal runMessage As String, ByVal emailRecipients As String, ByVal attachmentFormat As String)

            Me.ReportName = reportName
            Me.ReportUrl = reportUrl
            Me.ReportScope = scope
            Me.ListTemplate = listTemplate
            Me.Criteria = criteriaString
            Me.GroupByColumn = groupByColumn
            Me.DaysRange = daysRange
            Me.ExportPath = exportPath
            Me.ExportFormat = exportFormat
            Me.PublishPath = publishPath
            Me.PublishFormat = publishFormat
            Me.PublishOption = publishOption
            Me.PrinterName = printerName
            Me.LogFilePath = logFilePath
            Me.RunMessage = runMessage
            Me.EmailRecipients = emailRecipients
            Me.AttachmentFormat = attachmentFormat
        End Sub

    End Structure

    ''' <summary>
    ''' Set by CreateErrorLogFile2. The export and query code shown here logs through
    ''' ErrorLog.ActiveErrorLogWriter rather than this field.
    ''' </summary>
    Public ErrorLogWriter As IErrorLogWriter
    Public RunStartTime As DateTime
    Public RunEndTime As DateTime
    Public IsRunInProgress As Boolean
    ''' <summary>
    ''' Set by the licence check. While it is True, the &lt;Number of records&gt; header is capped
    ''' at EvaluationRecordLimit, and its negation is passed to SendReportMail.
    ''' </summary>
    Public IsLicenseInvalid As Boolean
    Public IsTrialLicense As Boolean
    Public IsBusy As Boolean
    ''' <summary>
    ''' Filled by GetTaskUserContext from the scheduler job's account.
    ''' </summary>
    Public TaskOwnerAccount As String
    Public StatusText As String
    Public IsScheduledRun As Boolean
    ''' <summary>
    ''' Warning text for the current task. Each note is either set directly when the text is empty
    ''' or appended after vbCrLf, and the whole text becomes the RunMessage of the ExportedReport
    ''' record.
    ''' </summary>
    Public RunWarnings As String

    ''' <summary>
    ''' When IsRunNow is set, TaskName followed by this marker is added as an extra folder level, so
    ''' run-now output goes to a different folder than scheduled output of the same task.
    ''' </summary>
    Public Const RunNowMarker As String = "-ARKSP-RUNNOW"
    Public Const CompletedStatusText As String = "Completed Successfully."
    Public Const RunningStatusText As String = "Running"
    ''' <summary>
    ''' The notes here begin with " -&gt; " so they read as suffixes once joined into RunWarnings.
    ''' </summary>
    Public Const CanceledByUserNote As String = " -> Canceled by the user."
    Public Const InvalidInputNote As String = " -> Invalid input."
    Public Const ReferLogNote As String = " -> Refer activity log."
    Public Const EvaluationExpiredText As String = "Evaluation period expired."
    Public Const TerminatedAbnormallyNote As String = " -> Terminated abnormally."
    Public Const ExportPathErrorNote As String = " -> Unable to create file on export path. Ensure the path existence.Verify the edit permission on the export path."
    Public Const PublishFailedNote As String = " -> Unable to publish the report in the specified url. Refer the log file."
    Public Const NoDataNote As String = " -> No data available. Verify the criteria."
    Public Const PermissionIssueNote As String = " -> Permission issue."
    Public Const IncompleteStatusText As String = "Incomplete."

    ''' <summary>
    ''' When True, the report is read from AlternateSourceName with the fields in SelectedFieldList,
    ''' instead of from the task's own report name and its built-in field list.
    ''' </summary>
    Public IsAlternateSource As Boolean
    Public AlternateSourceName As String
    Public ReportTitle As String
    ''' <summary>
    ''' Holds CRLF-separated field names. They are turned into a '|' list before the select clause
    ''' is built, and for monthly-usage sources entries named MonthN pick selected month columns.
    ''' </summary>
    Public SelectedFieldList As String
    Public TaskStatus As String
    ''' <summary>
    ''' Root folder of the source being zipped. ZipFilesAndFolders2 sets it before each
    ''' AddFilesAndFolder call, and each entry name is a file path with this prefix and one
    ''' separator removed.
    ''' </summary>
    Private zipRootPath As String
    Public TaskName As String
    Public ServerName As String
    Public SiteUrl As String
    Public ServerRoot As String
    ''' <summary>
    ''' Chooses the run-now folder layout for export paths and is passed to CreateSQLConnection.
    ''' </summary>
    Public IsRunNow As Boolean

    Private Const MODULENAME As String = "ARKSPSchedule"

    Public LogDetails As String = ""
    ''' <summary>
    ''' These two lists run in parallel: index i of ExportedReportCounts belongs to the name at
    ''' index i of ExportedReportNames, and GetReportExportName adds to them and increments them
    ''' together.
    ''' </summary>
    Public ExportedReportNames As New List(Of String)
    Public ExportedReportCounts As New List(Of Integer)

    'Notice shown for an evaluation copy of the product

    Public EvaluationNoticeText As String = "This is a 15-day evaluation copy of Admin Report Kit for SharePoint. It exports and prints only the first 100 records."
    Public ProductEdition As String = "x64 edition"
    ''' <summary>
    ''' A default that CheckEvaluationPeriodOrInstalled replaces with the licence's record limit. It
    ''' also goes to SendReportMail and to the report viewer.
    ''' </summary>
    Public EvaluationRecordLimit As Integer = 100
    Public IsInitialized As Boolean = False
    ''' <summary>
    ''' These folder lists are read only after one of the four log-based reports returns rows, when
    ''' ExportReport2 turns them into warning text.
    ''' </summary>
    Public AccessDeniedDirectories As New ArrayList
    Public MissingDirectories As New ArrayList
    ''' <summary>
    ''' Indexed by the sequence number passed to ExportReport2. FinishSchedulerUi clears it, so it
    ''' must be refilled before the next run.
    ''' </summary>
    Public ScheduledTasks As New List(Of ScheduledTask)
    Public ExportedReportRecords As New List(Of ExportedReport)
    ''' <summary>
    ''' ExportReport2 may write a default ExportFolder back into this structure, and later steps of
    ''' the same task then see that value.
    ''' </summary>
    Public CurrentSettings As ReportSettings = Nothing
    ''' <summary>
    ''' The last folder level of both the export paths and the task-history path.
    ''' </summary>
    Public CurrentRunId As String = ""
    Public PlaceholderDate As DateTime = CDate("1/1/1111")
    Public RunStopwatch As New Stopwatch


    ''' <summary>
    ''' Returns True for a full licence only. It returns False for an evaluation licence, a
    ''' rejected check code or when the licence check throws.
    ''' </summary>
    Public Function IsEvaluationValid() As Boolean
        ' Each call reruns the whole licence check and refreshes IsLicenseInvalid, IsTrialLicense,
        ' EvaluationNoticeText and EvaluationRecordLimit as a side effect.
        Return CheckEvaluationPeriodOrInstalled()
    End Function

    ''' <summary>True when the last licence check found a trial or no valid licence.</summary>
    Public Function EvalPeriodExpired() As Boolean
        ' Reads only the flags left by the last check and runs no check itself; before any check
        ' has run, both flags are False and so is the result.
        Return IsTrialLicense Or IsLicenseInvalid
    End Function

    ''' <summary>
    ''' Puts the schedule form into its running state: the status is refreshed, the running flags
    ''' are set and the controls are disabled. FinishSchedulerUi reverses each step in the same
    ''' order.
    ''' </summary>
    Public Sub ShowSchedulerBusy()
        My.Forms.Frm_SPScheduleList.RefreshTaskStatus()
        My.Forms.Frm_SPScheduleList.SetRunningState(True, False)
        My.Forms.Frm_SPScheduleList.EnableControls(False)
    End Sub

    ''' <summary>
    ''' Restores the form and then empties ScheduledTasks, so call it only after the last
    ''' ExportReport2 of a run, since that method indexes the list.
    ''' </summary>
    Public Sub FinishSchedulerUi()
        My.Forms.Frm_SPScheduleList.RefreshTaskStatus()
        My.Forms.Frm_SPScheduleList.SetRunningState(False, True)
        My.Forms.Frm_SPScheduleList.EnableControls(True)

        If (ScheduledTasks.Count > 0) Then
            ScheduledTasks.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Checks the task is running under whose user context.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DetermineScheduledRun() As Boolean
        Dim ds As New DataSet
        Dim dt As New DataTable("TaskProperties")
        Dim userContextStr As String = ""
        Try

            ' The table is first filled by the utility; the XML file below, when it exists,
            ' replaces it with the table read from disk.
            General.ScheduleUtility.LoadTaskProperties(dt)

            If System.IO.File.Exists(General.RuntimeConfig.AppdataPath + "\ARKSPSettings\TaskProperties.xml") Then
                ds.ReadXml(General.RuntimeConfig.AppdataPath + "\ARKSPSettings\TaskProperties.xml")
                dt = ds.Tables("TaskProperties")
                If (dt Is Nothing) = False Then
                    ' Apostrophes in the task name are doubled so that a name containing ' still
                    ' gives a valid DataTable.Select filter.
                    Dim rows() As DataRow = dt.Select("[Task Name]='" & Replace(TaskName, "'", "''") & "'")
                    ' Only the first matching row is used, and a DBNull owner leaves
                    ' userContextStr empty.
                    If ((rows.Length > 0) AndAlso (IsDBNull(rows(0)("Owner User")) = False)) Then
                        userContextStr = rows(0)("Owner User").ToString()
                    End If
                    dt = Nothing
                End If
            End If

            Dim userName As String = System.Environment.UserDomainName + "\" + System.Environment.UserName

            If (UCase(Trim(userContextStr)) = UCase(Trim(userName))) Then
                Return False
            Else
                Return True

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "IsDifferentUserContextRun()", ex.Message + "Retrieving task details.")
        End Try
        ' Reached only after an exception, which is also treated as a run under a different user.
        Return True
    End Function

    Private Function CheckEvaluationPeriodOrInstalled() As Boolean

        Dim check As Boolean
        Dim objLicenseOps As Licensing.ARKSP_License
        Try
            objLicenseOps = New Licensing.ARKSP_License()
            If Not IsNothing(objLicenseOps) Then
                objLicenseOps.SetMessageName("Admin Report Kit for SharePoint 2007")
                objLicenseOps.SetInstallKey("ARKSP2007")
                objLicenseOps.SetVersion("4.1")
                ' The licence files are looked up in a product folder under the machine-wide
                ' common application data folder.
                objLicenseOps.SetLicensePath(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera\ARKSP2007"))

                ''Checks the license files, if they are there, proceed. Otherwise error
                Dim errorCode As Integer = CInt(objLicenseOps.CheckLicenseFiles("ARKSP2007", "4.1", 1))
                ' Codes 0 and 1 are accepted. Any other code sets IsLicenseInvalid and returns
                ' False.
                Select Case errorCode
                    Case 0, 1
                        IsLicenseInvalid = False
                        IsTrialLicense = objLicenseOps.IsEvaluation()

                        check = Not (IsTrialLicense)
                    Case Else
                        IsLicenseInvalid = True
                        IsTrialLicense = False
                        check = False
                End Select

                ' The notice text and the record limit are rebuilt from the licence object after
                ' every check that does not throw, whatever code it returned. They feed the report
                ' viewer, the mail call and the header row cap.
                EvaluationNoticeText = "This is a " & CType(objLicenseOps.GetdaystoExpire(), Integer) & " evaluation copy of Admin Report Kit for SharePoint 2007. It exports and prints only the first " & objLicenseOps.GetMaxEvaluationRecords() & " records."
                EvaluationRecordLimit = Convert.ToInt32(objLicenseOps.GetMaxEvaluationRecords())
                objLicenseOps = Nothing
            End If

            Return check
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "CheckEvaluation()", ex.Message + "-License Component")
            ' Any exception counts as not licensed. IsLicenseInvalid and IsTrialLicense keep their
            ' earlier values in that case, so EvalPeriodExpired may still report the previous
            ' result.
            Return False
        End Try

    End Function

    Public Function PrepareRun() As Boolean
        Dim isPrepared As Boolean = True
        Try
            ' Only the status text is set. The result is False only when that call throws.
            DisplayHelper.SetDisplayText("Preparing...")
            Return isPrepared
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "Prepare()", ex.Message)
            isPrepared = False
        End Try
        Return isPrepared
    End Function

    Public ReadOnly Property TaskHistoryFilePath() As String
        Get
            ' Reading this property creates the run's history folder as a side effect, so TaskName
            ' and CurrentRunId must be set before the first read.
            If Not Directory.Exists(Path.Combine(General.RuntimeConfig.AppdataPath, "ARKSPSettings\TaskHistory\" & TaskName & "\" & CurrentRunId)) Then
                Directory.CreateDirectory(Path.Combine(General.RuntimeConfig.AppdataPath, "ARKSPSettings\TaskHistory\" & TaskName & "\" & CurrentRunId))
            End If
            Return Path.Combine(General.RuntimeConfig.AppdataPath, "ARKSPSettings\TaskHistory\" & TaskName & "\" & CurrentRunId & "\TaskHistory.xml")
        End Get
    End Property

    ''' <summary>
    ''' Create log file on the configured path
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateErrorLogFile2(ByVal path As String) As Boolean
        Try
            Dim logHeaderList As New ArrayList
            ' Each call creates a new XML log writer and stores it in ErrorLogWriter; its product
            ' details and headers are set before the log path is assigned.
            ErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Xml)
            ErrorLogWriter.ProductName = "ARKSP"
            ErrorLogWriter.ProductLongName = "Admin Report Kit for SharePoint 2007"
            ErrorLogWriter.ProductVersion = "4.1"
            ErrorLogWriter.GatewaySignalName = "ARKSP2007 Product Log Gateway"
            ErrorLogWriter.EnableSignaling = True
            Dim isCreated As Boolean = True
            logHeaderList.Add(New LogHeader("Version of SharePoint service", General.RuntimeConfig.GetSharePointVersion()))
            ' ProductEdition keeps its previous value when the product type is neither SP64 nor
            ' SP32, and that value then goes into the header.
            If General.RuntimeConfig.ProductType = General.RuntimeConfig.Products.SP64 Then
                ProductEdition = "x64 edition"
            ElseIf General.RuntimeConfig.ProductType = General.RuntimeConfig.Products.SP32 Then
                ProductEdition = "x86 edition"
            End If
            logHeaderList.Add(New LogHeader("Product Edition", ProductEdition))
            ErrorLogWriter.LogHeaders = logHeaderList
            ErrorLogWriter.ErrorLogPath = path
            Return isCreated
        Catch ex As Exception
            ' Failures are logged through the already active writer, and the function still
            ' returns True afterwards.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "CreateErrorLogFile()", ex.Message + "- Log file creation")
        End Try
        Return True

    End Function


    Public Sub ExportReport2(ByVal exportSequenceNumber As Integer, ByVal isExecuteTask As Boolean, ByVal cancelExport As Boolean)

        Dim mailStatus As General.RuntimeConfig.MailResult
        Dim cnx As System.Data.SqlClient.SqlConnection = Nothing

        ' Starts as Invalid and is changed only by SendReportMail; the Select Case below logs only
        ' Sent and Error.
        mailStatus = General.RuntimeConfig.MailResult.Invalid

        Try
            Dim srcData As DataTable = Nothing
            Dim exportpath As String = ""
            Dim sqlStatement As String = ""
            Dim arkspReportViewer As Pelvera.ReportViewer.Manager.Main = Nothing
            Dim scopeText As String = ""
            Dim fullexportpath As String = ""
            Dim logQuery As String = ""
            Dim exportFormat As String = ""
            Dim publishpath As String = ""
            Dim publishFormat As String = ""
            Dim exportTaskReportNameWithoutExtension As String = ""
            Dim attachmentFormat As String = ""
            Dim createZip As Boolean = False

            ' When isExecuteTask is False nothing is queried, but the code still reaches the
            ' summary below, which adds InvalidInputNote and records the configured folders.
            If (isExecuteTask = True) Then

                ' The scope comes from the task's report name or, for an alternate source, from
                ' AlternateSourceName. A name GetReportScope does not know gives an empty scope,
                ' and the task is then marked incomplete.
                If (IsAlternateSource = False) Then
                    scopeText = GetReportScope(CurrentSettings.ReportName)
                Else
                    scopeText = Trim(GetReportScope(AlternateSourceName))
                End If

                If Trim(scopeText) <> "" Then

                    If (IsAlternateSource = False) Then
                        ' BuildCreateSQLStatement supplies the source part of the query;
                        ' BuildExportQuery later puts it after "SELECT <columns> FROM".
                        sqlStatement = CStr(General.ScheduleUtility.BuildCreateSQLStatement(scopeText, CurrentSettings.ReportName))
                    Else
                        sqlStatement = CStr(General.ScheduleUtility.BuildCreateSQLStatement(scopeText, AlternateSourceName))
                    End If

                    ' The connection is closed in Finally whatever happens below. A Nothing result
                    ' skips all querying, and no log line is written here.
                    cnx = General.SharePointAdapter.CreateSQLConnection(SiteUrl, IsRunNow, TaskName, "Schedule-ExportReport()")
                    If Not (cnx Is Nothing) Then

                        If cnx.State = ConnectionState.Open Then
                            Dim isSTSCustomReportField As Boolean = False

                            ' There are three query paths: the task's own report, which may also
                            ' yield a total-hits statement for monthly-usage reports; an alternate
                            ' source that is a monthly-usage report; and any other alternate
                            ' source.
                            If (IsAlternateSource = False) Then

                                Dim totalHitsQuery As String = ""
                                logQuery = BuildExportQuery(sqlStatement, exportSequenceNumber, totalHitsQuery)

                                ' For monthly-usage reports the hits table is prepared and the
                                ' total-hits update runs before the select, so [Total Hits] holds
                                ' the sum of the selected months when the data is read.
                                If General.ReportHelper.IsSTSUsageEventID(CurrentSettings.ReportName) = True Then
                                    isSTSCustomReportField = True
                                    ' The statement is empty when no months are selected; nothing
                                    ' is read then, srcData stays Nothing and only a log line is
                                    ' written.
                                    If Not String.IsNullOrEmpty(totalHitsQuery) Then
                                        If General.SharePointAdapter.CreateSTSTotalHitsCalculationQuery(cnx, "SiteMonthlyHitsTable", "ExportReport()") Then

                                            General.SharePointAdapter.ExecuteSQLCommandWithMonths(totalHitsQuery, cnx, "Schedule-STSTotalHitsCalculationQuery")
                                            srcData = General.SharePointAdapter.GetDataTableByRunningQuery(logQuery, cnx, "Schedule-ExportReport()")
                                        Else
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Schedule:", "ExportReport()", "Unable to generate STS monthly reprots due to the permissions issue. URL : " + ScheduledTasks(exportSequenceNumber).ReportUrl)
                                        End If
                                    Else
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Schedule:", "ExportReport()", "Unable to generate STS monthly reprots due to the permissions issue. URL : " + ScheduledTasks(exportSequenceNumber).ReportUrl)
                                    End If
                                End If

                            ElseIf General.ReportHelper.IsSTSUsageEventID(AlternateSourceName) = True Then

                                isSTSCustomReportField = True

                                Dim monthTotalQuery As String = ""
                                ' Without selected months there are no month columns to select or
                                ' sum, so nothing is read for the alternate monthly-usage source.
                                If Core.ReportHelper.SelectedMonths IsNot Nothing AndAlso Core.ReportHelper.SelectedMonths.Count > 0 Then
                                    logQuery = GetExportQueryForSTSCustomReportFields(sqlStatement, exportSequenceNumber, monthTotalQuery)
                                    If Not String.IsNullOrEmpty(logQuery) Then

                                        If General.SharePointAdapter.CreateSTSTotalHitsCalculationQuery(cnx, "SiteMonthlyHitsTable", "ExportReport()") Then

                                            General.SharePointAdapter.ExecuteSQLCommandWithMonths(monthTotalQuery, cnx, "Schedule-ExportReport()")

                                            srcData = General.SharePointAdapter.GetDataTableByRunningQuery(logQuery, cnx, "Schedule-ExportReport()")
                                        Else
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Schedule:", "ExportReport()", "Unable to generate STS monthly reprots due to the permissions issue. URL : " + ScheduledTasks(exportSequenceNumber).ReportUrl)
                                        End If
                                    Else
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Schedule:", "ExportReport()", "Unable to generate STS monthly reprots due to the permissions issue. URL : " + ScheduledTasks(exportSequenceNumber).ReportUrl)
                                    End If
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Schedule:", "ExportReport()", "Unable to generate STS monthly reprots due to the permissions issue. URL : " + ScheduledTasks(exportSequenceNumber).ReportUrl)
                                End If

                            Else
                                logQuery = BuildExportQuery(sqlStatement, exportSequenceNumber)
                            End If

                            ' Both monthly-usage paths have already read srcData or left it
                            ' Nothing, so only the other reports are queried here.
                            If isSTSCustomReportField = False Then
                                srcData = General.SharePointAdapter.GetDataTableByRunningQuery(logQuery, cnx, "Schedule-ExportReport()")

                            End If

                            ' Nothing means the query failed or was skipped. The task then gets no
                            ' mail, no output and no data warnings, but it still gets a summary
                            ' record below.
                            If Not (srcData Is Nothing) Then
                                Dim reportSource As String = ""
                                ' Mail goes out before any export and uses srcData directly. Its
                                ' attachment format comes from AttachmentFormatName, not from the
                                ' export format.
                                If (CurrentSettings.EmailRecipients <> "") Then
                                    My.Forms.Frm_SPScheduleList.lbl_action.Text = " E-mailing Data."
                                    Dim mailCriteria As String = ""
                                    Dim mailListTemplate As String = ""

                                    mailCriteria = Trim(ScheduledTasks(exportSequenceNumber).Criteria)
                                    ' The template is passed only for List scope with a real
                                    ' template; otherwise mailListTemplate stays empty.
                                    If (scopeText = "List") And Not (ScheduledTasks(exportSequenceNumber).ListTemplate = "Not Applicable") Then
                                        mailListTemplate = ScheduledTasks(exportSequenceNumber).ListTemplate
                                    End If

                                    If (IsAlternateSource = False) Then
                                        reportSource = ScheduledTasks(exportSequenceNumber).ReportName
                                    Else
                                        reportSource = AlternateSourceName
                                    End If

                                    ' Example: ExportFolder D:\Out, task T and run R give
                                    ' D:\Out\T\R; a run-now adds the T-plus-marker level before R.
                                    If IsRunNow = False Then
                                        fullexportpath = CurrentSettings.ExportFolder & "\" & TaskName & "\" & CurrentRunId
                                    Else
                                        fullexportpath = CurrentSettings.ExportFolder & "\" & TaskName & "\" & TaskName & RunNowMarker & "\" & CurrentRunId
                                    End If

                                    attachmentFormat = GetAttachmentFormat()
                                    Dim mailReportFileName As String = GetReportFileName(scopeText, ScheduledTasks(exportSequenceNumber).ReportScope, ScheduledTasks(exportSequenceNumber).ReportUrl)
                                    ' Each GetReportExportName call advances the count for this
                                    ' report name, so a task that both mails and exports advances
                                    ' it twice.
                                    Dim attachmentName As String = GetReportExportName(exportSequenceNumber, scopeText, mailReportFileName)

                                    ' DaysRange is passed as it stands, while both date bounds are
                                    ' given as DateTime.MinValue.
                                    mailStatus = General.RuntimeConfig.SendReportMail(True, Path.Combine(ErrorLog.ActiveErrorLogWriter.ErrorLogPath, ErrorLog.ActiveErrorLogWriter.ErrorLogFile), Not IsLicenseInvalid, EvaluationRecordLimit, System.Environment.MachineName, scopeText, CurrentSettings.ReportName, attachmentName, ScheduledTasks(exportSequenceNumber).ReportScope, ScheduledTasks(exportSequenceNumber).ReportUrl, mailCriteria, mailListTemplate, reportSource, ScheduledTasks(exportSequenceNumber).DaysRange, DateTime.MinValue, DateTime.MinValue, srcData, CurrentSettings.EmailTo, CurrentSettings.EmailCc, CurrentSettings.EmailRecipients, CurrentSettings.EmailSubject, CurrentSettings.EmailAttachmentName, attachmentFormat, fullexportpath, CurrentSettings.IsEmailEnabled, CurrentSettings.ReportHeaders)
                                    ' In VB each Case stands alone. Cancelled, Saved and Scheduled
                                    ' log nothing; only Sent logs success and Error logs the error.
                                    Select Case mailStatus
                                        Case General.RuntimeConfig.MailResult.Sent
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("E-mailed Report Name : " & ScheduledTasks(exportSequenceNumber).ReportName + " , URL : " & ScheduledTasks(exportSequenceNumber).ReportUrl, "")
                                        Case General.RuntimeConfig.MailResult.Cancelled
                                        Case General.RuntimeConfig.MailResult.Saved
                                        Case General.RuntimeConfig.MailResult.Scheduled
                                        Case General.RuntimeConfig.MailResult.Error
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Report Name : " & ScheduledTasks(exportSequenceNumber).ReportName + " , URL : " & ScheduledTasks(exportSequenceNumber).ReportUrl, "Error in sending e-mail: " & mailStatus.ToString())

                                    End Select
                                End If

                                'Export with Formatting
                                If CurrentSettings.ExportFormatName <> "" Or CurrentSettings.PublishFormatName <> "" Or CurrentSettings.PrinterName.Length > 0 Then
                                    'Building ReportViewer And Instance
                                    arkspReportViewer = New Pelvera.ReportViewer.Manager.Main("Fabrikam's Admin Report Kit for SharePoint 2007", "4.1", "ARKSP2007", My.Application.Info.DirectoryPath, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, IsLicenseInvalid, EvaluationNoticeText, EvaluationRecordLimit, False, False, False, False)
                                    Dim criteria As String = ""
                                    Dim listTemplate As String = ""
                                    Dim dateRange As String = ""
                                    Dim dataAvailableSince As String = ""
                                    Dim totalRowCount As Integer = 0

                                    If (Not srcData Is Nothing) Then
                                        totalRowCount = srcData.Rows.Count()
                                        If (totalRowCount > 0) Then
                                            ' totalRowCount is capped at EvaluationRecordLimit
                                            ' whenever IsLicenseInvalid is True. Example: 250
                                            ' rows with a limit of 100 shows 100. The cap only
                                            ' changes the <Number of records> header, not srcData.
                                            If (IsLicenseInvalid = True) Then

                                                If (totalRowCount > EvaluationRecordLimit) Then
                                                    totalRowCount = EvaluationRecordLimit
                                                End If

                                            End If
                                        End If
                                    End If

                                    ' Header placeholder values: blank criteria, a non-List scope
                                    ' or a "Not Applicable" template all show "Not applicable".
                                    If (Trim(ScheduledTasks(exportSequenceNumber).Criteria) <> "") Then
                                        criteria = ScheduledTasks(exportSequenceNumber).Criteria
                                    Else
                                        criteria = "Not applicable"
                                    End If
                                    If ((scopeText = "List") And Not (ScheduledTasks(exportSequenceNumber).ListTemplate = "Not Applicable")) Then
                                        listTemplate = ScheduledTasks(exportSequenceNumber).ListTemplate
                                    Else
                                        listTemplate = "Not applicable"
                                    End If

                                    If (IsAlternateSource = False) Then
                                        reportSource = ScheduledTasks(exportSequenceNumber).ReportName
                                    Else
                                        reportSource = AlternateSourceName
                                    End If

                                    ' The date-range and data-available-since texts apply only to
                                    ' CAML-based sources, and the second also needs a source whose
                                    ' data can be found in deleted items; every other case shows
                                    ' "Not applicable".
                                    If (General.ReportHelper.IsCaml(reportSource) = True) Then
                                        If (ScheduledTasks(exportSequenceNumber).DaysRange > 0) Then
                                            dateRange = "Last " & ScheduledTasks(exportSequenceNumber).DaysRange & " days"
                                        Else
                                            dateRange = "Not applicable"
                                        End If

                                        If (General.ReportHelper.CanBeDataAvailabileInDeletedItems(reportSource) = True) Then
                                            dataAvailableSince = General.RuntimeConfig.DeletedItemDates.ToString()
                                        Else
                                            dataAvailableSince = "Not applicable"
                                        End If
                                    Else
                                        dateRange = "Not applicable"
                                        dataAvailableSince = "Not applicable"
                                    End If


                                    'Adding Header for Report
                                    If (CurrentSettings.ReportHeaders <> "") Then
                                        Dim paramstr() As String
                                        Dim paramBody() As String
                                        Dim reportPropertyName As String
                                        Dim reportPropertyValue As String

                                        ' Splitting on CR and trimming each piece removes the LF
                                        ' left over from CRLF line ends. Each line is split at the
                                        ' first ": " only, so values may contain more colons.
                                        ' Example: "Records: <Number of records>" with 250 rows,
                                        ' an invalid licence and a limit of 100 gives the header
                                        ' "Records" with value "100".
                                        paramstr = CurrentSettings.ReportHeaders.Split(ControlChars.Cr)

                                        For lngCount As Integer = 0 To paramstr.Length() - 1
                                            paramstr(lngCount) = paramstr(lngCount).Trim()
                                            paramBody = paramstr(lngCount).Split(New String() {": "}, 2, StringSplitOptions.None)

                                            reportPropertyName = paramBody(0).ToString
                                            reportPropertyValue = paramBody(1).ToString
                                            reportPropertyValue = reportPropertyValue.Replace("<Report Name>", CurrentSettings.ReportName)
                                            reportPropertyValue = reportPropertyValue.Replace("<URL>", ScheduledTasks(exportSequenceNumber).ReportUrl)
                                            reportPropertyValue = reportPropertyValue.Replace("<Scope>", ScheduledTasks(exportSequenceNumber).ReportScope)
                                            reportPropertyValue = reportPropertyValue.Replace("<Report Category>", scopeText)
                                            reportPropertyValue = reportPropertyValue.Replace("<Number of records>", totalRowCount.ToString())
                                            reportPropertyValue = reportPropertyValue.Replace("<Criteria>", criteria)
                                            reportPropertyValue = reportPropertyValue.Replace("<List Template>", listTemplate)
                                            reportPropertyValue = reportPropertyValue.Replace("<Date range>", dateRange)
                                            reportPropertyValue = reportPropertyValue.Replace("<Data available since>", dataAvailableSince)

                                            arkspReportViewer.AddReportHeader(reportPropertyName.ToString(), reportPropertyValue)
                                        Next
                                    End If

                                    'Assigning DataSource for Report
                                    arkspReportViewer.CreateReportUsingDataTable(srcData)

                                    'LoadReportViewer 
                                    arkspReportViewer.LoadReportViewer()

                                    ' The file-name parts come from SharePoint titles looked up
                                    ' for the task's URL; BuildReportName decides which of them
                                    ' appear.
                                    Dim reportFileName As String = GetReportFileName(scopeText, ScheduledTasks(exportSequenceNumber).ReportScope, ScheduledTasks(exportSequenceNumber).ReportUrl)

                                    exportpath = GetReportExportName(exportSequenceNumber, scopeText, reportFileName)

                                    ' An empty export folder falls back to the Export folder under
                                    ' AppdataPath and is written back into CurrentSettings. A
                                    ' configured folder that is missing or fails the write test
                                    ' sets createZip, which sends publish output to that fallback
                                    ' folder.
                                    If CurrentSettings.ExportFolder = "" Then
                                        CurrentSettings.ExportFolder = General.RuntimeConfig.AppdataPath & "\Export"
                                    ElseIf (VerifyWritePermissionOnFolder2(CurrentSettings.ExportFolder) = False) Then
                                        createZip = True
                                    End If

                                    If IsRunNow = False Then
                                        fullexportpath = CurrentSettings.ExportFolder & "\" & TaskName & "\" & CurrentRunId
                                    Else
                                        fullexportpath = CurrentSettings.ExportFolder & "\" & TaskName & "\" & TaskName & RunNowMarker & "\" & CurrentRunId
                                    End If

                                    ' An export format name that is not recognised gives an empty
                                    ' result, and the export step is then skipped.
                                    exportFormat = GetExportFormat()

                                    If exportFormat <> "" Then
                                        My.Forms.Frm_SPScheduleList.lbl_action.Text = " Exporting Data."
                                        arkspReportViewer.Export(fullexportpath, exportpath, exportFormat, True, "")
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Exported Report Name : " & ScheduledTasks(exportSequenceNumber).ReportName + " , URL : " & ScheduledTasks(exportSequenceNumber).ReportUrl, "")
                                    End If

                                    ' Publishing needs both a folder URL and a format. When the
                                    ' publish format differs from the export format, the report is
                                    ' exported again in that format for the upload; when they
                                    ' match, the file already exported is uploaded and kept.
                                    If (CurrentSettings.PublishFolder <> "" And CurrentSettings.PublishFormatName <> "") Then
                                        My.Forms.Frm_SPScheduleList.lbl_action.Text = " Publishing Data."
                                        If (createZip = True) Then
                                            ' The fallback path is used only when the configured
                                            ' export folder failed the write test.
                                            fullexportpath = General.RuntimeConfig.AppdataPath & "\Export\" & TaskName & "\" & TaskName & RunNowMarker & "\" & CurrentRunId
                                        End If

                                        publishFormat = GetPublishFormat()
                                        If (exportFormat <> publishFormat) Then
                                            arkspReportViewer.Export(fullexportpath, exportpath, publishFormat, True, "")
                                        End If

                                        exportTaskReportNameWithoutExtension = exportpath

                                        ' The name without its extension is what
                                        ' UploadFiletoLibrary appends the publish extension to,
                                        ' giving the library file name.
                                        General.ReportHelper.TrimExtension(exportTaskReportNameWithoutExtension, True)

                                        ' PublishReportFile gets the full local file path and may
                                        ' append PublishFailedNote to RunWarnings.
                                        PublishReportFile(fullexportpath & "\" & exportpath & "." & publishFormat, CurrentSettings.PublishFolder, publishFormat, CurrentSettings.PublishOwner, exportTaskReportNameWithoutExtension)
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Published Report Name : " & ScheduledTasks(exportSequenceNumber).ReportName + " , URL : " & ScheduledTasks(exportSequenceNumber).ReportUrl, "")

                                        If (exportFormat <> publishFormat) Then
                                            ' The extra publish-format copy is removed after the
                                            ' upload. Directory.Delete without recursion throws on
                                            ' a non-empty folder, and the empty catch ignores
                                            ' that, so the folder goes only when nothing else is
                                            ' left in it.
                                            System.IO.File.Delete(fullexportpath & "\" & exportTaskReportNameWithoutExtension & "." & publishFormat)
                                            Try
                                                Directory.Delete(fullexportpath)
                                            Catch deleteEx As Exception
                                            End Try
                                        End If

                                    End If

                                    ' Printing passes the configured export folder and format name
                                    ' from CurrentSettings, not fullexportpath.
                                    If (CurrentSettings.PrinterName.Length > 0) Then

                                        ' Example: a stored LeftMargin of 75 becomes 0.75 before
                                        ' it reaches PrintReportData.
                                        Dim leftMargin As Decimal = CDec(Convert.ToDouble(CurrentSettings.LeftMargin) / 100)
                                        Dim rightMargin As Decimal = CDec(Convert.ToDouble(CurrentSettings.RightMargin) / 100)
                                        Dim topMargin As Decimal = CDec(Convert.ToDouble(CurrentSettings.TopMargin) / 100)
                                        Dim bottomMargin As Decimal = CDec(Convert.ToDouble(CurrentSettings.BottomMargin) / 100)
                                        Dim headerMargin As Decimal = CDec(Convert.ToDouble(CurrentSettings.HeaderMargin) / 100)
                                        Dim footerMargin As Decimal = CDec(Convert.ToDouble(CurrentSettings.FooterMargin) / 100)

                                        arkspReportViewer.PrintReportData(CurrentSettings.PrinterName, CurrentSettings.ExportFolder, CurrentSettings.ReportName, CurrentSettings.ExportFormatName, True, CurrentSettings.IsLandscape, leftMargin, rightMargin, CurrentSettings.PaperSize, topMargin, bottomMargin, headerMargin, footerMargin)

                                    End If

                                End If

                                ' An empty result warns only when criteria were set; an empty
                                ' report without criteria adds nothing.
                                If srcData.Rows.Count = 0 Then
                                    If (Trim(ScheduledTasks(exportSequenceNumber).Criteria) <> "") Then
                                        If RunWarnings = "" Then
                                            RunWarnings = NoDataNote
                                        Else
                                            RunWarnings = RunWarnings & vbCrLf & NoDataNote
                                        End If
                                    End If
                                Else

                                    Dim report_type As String = ""
                                    report_type = ScheduledTasks(exportSequenceNumber).ReportName
                                    ' For these four log-based reports the folder lists become
                                    ' warnings. Each missing folder is put in front of the
                                    ' existing text, so X then Y give "Y,X," followed by any
                                    ' earlier warnings under one heading. Access-denied folders
                                    ' are added after a line break, also in reverse order.
                                    If (report_type = "Site User Logon" Or report_type = "List Visits" Or report_type = "Page Visits" Or report_type = "Last Deleted Items (Library only)") Then
                                        If (MissingDirectories.Count > 0) Then
                                            For Each folderStr As String In MissingDirectories.ToArray
                                                RunWarnings = folderStr & "," & RunWarnings
                                            Next
                                            RunWarnings = "Following directories not available: " & vbCrLf & RunWarnings
                                        End If
                                        If (AccessDeniedDirectories.Count > 0) Then
                                            Dim notHaveAccessToDirectory As String = ""
                                            For Each deniedFolder As String In AccessDeniedDirectories.ToArray
                                                notHaveAccessToDirectory = deniedFolder & "," & notHaveAccessToDirectory
                                            Next
                                            RunWarnings = RunWarnings & vbCrLf & "Access denied for following directories: " & vbCrLf & notHaveAccessToDirectory
                                        End If
                                    End If


                                End If
                            End If
                        Else
                            ' Reached when the connection object exists but is not open.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "ExportReport()", "Unable to retrieve data from database.")
                        End If
                    End If
                Else
                    ' Empty scope: the task is marked incomplete unless a warning is already
                    ' there, and the log entry is written in both cases.
                    If RunWarnings = "" Then
                        RunWarnings = IncompleteStatusText
                    End If
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "ExportReport()", "Unable to connect the database.")
                End If


            End If

            If (Not arkspReportViewer Is Nothing) Then
                arkspReportViewer = Nothing
            End If

            If srcData IsNot Nothing Then
                srcData = Nothing
            End If

            ' Summary paths: when no output path was built, the record shows the configured folder
            ' and format name; otherwise it shows the full file path with the export extension.
            If (fullexportpath = "") Then
                fullexportpath = CurrentSettings.ExportFolder
                exportFormat = CurrentSettings.ExportFormatName
            Else
                fullexportpath = fullexportpath & "\" & exportpath & "." & exportFormat
            End If

            ' Likewise, the publish entry is the configured folder and format name when nothing
            ' was published, and otherwise the library URL plus the published file name.
            If (publishFormat = "") Then
                publishpath = CurrentSettings.PublishFolder
                publishFormat = CurrentSettings.PublishFormatName
            Else
                publishpath = Trim(CurrentSettings.PublishFolder) & "/" & exportTaskReportNameWithoutExtension & "." & publishFormat

            End If


            ' For invalid input both paths are reset to the configured folders, whatever was built
            ' above.
            If (isExecuteTask = False) Then

                If RunWarnings = "" Then
                    RunWarnings = InvalidInputNote
                Else
                    RunWarnings = RunWarnings & vbCrLf & InvalidInputNote
                End If
                fullexportpath = CurrentSettings.ExportFolder
                publishpath = CurrentSettings.PublishFolder
            End If

            ' The cancel note goes after any other warning, so it is always the last note in the
            ' text.
            If (cancelExport = True) Then
                If RunWarnings = "" Then
                    RunWarnings = CanceledByUserNote
                Else
                    RunWarnings = RunWarnings & vbCrLf & CanceledByUserNote
                End If
            End If

            If (RunWarnings <> "") Then
                If (RunWarnings.StartsWith(vbCrLf)) Then
                    RunWarnings = Trim(RunWarnings)
                End If
            End If

            ' The record is added only when nothing above threw. A failing task is logged but gets
            ' no ExportedReport entry and no form update.
            DumpExportedReportDetails(CurrentSettings.ReportName, fullexportpath, exportFormat, publishpath, publishFormat, CurrentSettings.PublishOwner, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, ScheduledTasks(exportSequenceNumber).ReportUrl, ScheduledTasks(exportSequenceNumber).ReportScope, ScheduledTasks(exportSequenceNumber).Criteria, ScheduledTasks(exportSequenceNumber).ListTemplate, ScheduledTasks(exportSequenceNumber).GroupByColumn, ScheduledTasks(exportSequenceNumber).DaysRange, CurrentSettings.PrinterName, RunWarnings, CurrentSettings.EmailRecipients, CurrentSettings.AttachmentFormatName)

            Return

        Catch ex As Exception
            ' The exception is logged together with the report name and is not rethrown, so the
            ' caller can go on to the next task.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "ExportReport()", ex.Message() + "-" + CurrentSettings.ReportName)
        Finally
            ' Runs on every path, including the early Return above.
            If Not cnx Is Nothing Then
                cnx.Close()
                cnx = Nothing
            End If
        End Try

    End Sub

    Public Function ZipFilesAndFolders2(ByVal sourcePaths As String, ByVal zipFilePath As String) As Boolean
        Dim separator As Char = ";"c
        Dim sourceFileInfo As FileInfo
        Dim zipPackage As Package
        Dim isZipped As Boolean
        Try
            isZipped = False
            ' An existing zip is deleted first so that OpenOrCreate starts an empty package. If
            ' the delete fails it is logged, and the old package is opened and added to instead.
            If Not String.IsNullOrEmpty(zipFilePath) Then
                Try
                    If File.Exists(zipFilePath) Then
                        File.Delete(zipFilePath)
                    End If
                Catch deleteEx As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "ZipFilesAndFolders()", "File delete-" + deleteEx.Message)
                End Try
            End If
            zipPackage = Package.Open(zipFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite)
            ' Sources are separated by ';', and a path that is neither a folder nor a file is
            ' skipped without a log line. Example: "D:\A;D:\B\r.pdf" stores D:\A\x.xml as "x.xml",
            ' D:\A\s\y.txt as "s\y.txt" and the single file as "r.pdf".
            For Each sourcePath As String In sourcePaths.Split(separator)
                If Directory.Exists(sourcePath) Then
                    ' zipRootPath must be set before the call, because AddFilesAndFolder cuts it
                    ' off the front of each file path.
                    zipRootPath = sourcePath
                    AddFilesAndFolder(sourcePath, zipPackage)
                ElseIf File.Exists(sourcePath) Then
                    sourceFileInfo = New FileInfo(sourcePath)
                    zipRootPath = sourceFileInfo.Directory.FullName
                    AddFilesAndFolder(sourcePath, zipPackage)
                End If
            Next
            ' isZipped is set before Flush and Close; if either throws, the catch sets it back to
            ' False.
            isZipped = True
            zipPackage.Flush()
            zipPackage.Close()
        Catch ex As Exception
            isZipped = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "ZipFilesAndFolders()", ex.Message)
        End Try
        Return isZipped
    End Function

    Private Sub AddFilesAndFolder(ByVal sourcePath As String, ByVal zipPackage As Package)
        Dim relativePath As String = ""
        Try
            If Directory.Exists(sourcePath) Then
                ' A folder's own files are added before its subfolders, which recurse with the
                ' same root. An error is logged and ends only the current call, and the parent
                ' carries on with its next subfolder.
                If Directory.GetFiles(sourcePath).Length > 0 Then
                    For Each filePath As String In Directory.GetFiles(sourcePath)
                        ' Example: root D:\A and file D:\A\s\y.txt give "s\y.txt", dropping the
                        ' root and one separator character.
                        relativePath = filePath.Substring(zipRootPath.Length + 1, filePath.Length - zipRootPath.Length - 1)
                        AddFileToZip(relativePath, filePath, zipPackage)
                    Next
                End If
                If Directory.GetDirectories(sourcePath).Length > 0 Then
                    For Each folderPath As String In Directory.GetDirectories(sourcePath)
                        AddFilesAndFolder(folderPath, zipPackage)
                    Next
                End If
            ElseIf File.Exists(sourcePath) Then
                relativePath = sourcePath.Substring(zipRootPath.Length + 1, sourcePath.Length - zipRootPath.Length - 1)
                AddFileToZip(relativePath, sourcePath, zipPackage)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "AddFilesAndFolder()", ex.Message)
        End Try
    End Sub

    Private Sub AddFileToZip(ByVal relativePath As String, ByVal filePath As String, ByVal zipPackage As Package)
        Dim contentType As String
        Dim partPath As String = ""
        contentType = ""
        Dim fileBytes As Byte()
        Dim zipPart As PackagePart
        Dim partUri As Uri
        Try
            If relativePath.Contains("") Then
                ' Spaces in the relative path become underscores, so entry names can differ from
                ' the file names on disk.
                partPath = relativePath.Replace(" ", "_")
            Else
                partPath = relativePath
            End If
            partUri = PackUriHelper.CreatePartUri(New Uri(partPath, UriKind.Relative))
            ' An existing part with the same URI is removed first, so two sources that map to the
            ' same name keep the one added later.
            If zipPackage.PartExists(partUri) Then
                zipPackage.DeletePart(partUri)
            End If
            contentType = "application/zip"
            ' The content type follows the lower-cased extension, and any extension not listed
            ' gets application/octet-stream.
            Select Case Path.GetExtension(filePath).ToLower()
                Case ".xml"
                    contentType = "text/xml"
                Case ".txt"
                    contentType = "text/plain"
                Case ".rtf"
                    contentType = "application/rtf"
                Case ".gif"
                    contentType = "image/gif"
                Case ".jpeg"
                    contentType = "image/jpeg"
                Case ".tiff"
                    contentType = "image/tiff"
                Case ".pdf"
                    contentType = "application/pdf"
                ' ".jpg" and ".tif" fall to the Case Else.
                Case ".doc", ".docx"
                    contentType = "application/msword"
                Case ".ppt"
                    contentType = "application/vnd.ms-powerpoint"
                Case ".xls"
                    contentType = "application/vnd.ms-excel"
                Case Else
                    contentType = "application/octet-stream"
            End Select
            ' The part uses normal compression. The whole file is read into memory and written to
            ' the part stream in a single call.
            zipPart = zipPackage.CreatePart(partUri, contentType, CompressionOption.Normal)
            fileBytes = File.ReadAllBytes(filePath)
            zipPart.GetStream().Write(fileBytes, 0, fileBytes.Length)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "AddFileToZip()", ex.Message)
        End Try
    End Sub

    Private Sub DumpExportedReportDetails(ByVal ReportName As String, ByVal exportPath As String, ByVal exportFormat As String, ByVal publishURL As String, ByVal publishFormat As String, ByVal editAction As String, ByVal logFile As String, ByVal URI As String, ByVal scope As String, ByVal CriteriaString As String, ByVal listcollectionName As String, ByVal groupByColumn As String, ByVal datevalue As Integer, ByVal printerName As String, ByVal runMessage As String, ByVal emailRecipients As String, ByVal attachmentFormat As String)
        Try

            ' The publish URL is kept in the record only when a publish edit action is set.
            If Trim(editAction) = "" Then
                publishURL = ""
            End If

            ' The export path is blanked whenever no export format name is configured, whatever
            ' path was passed in.
            If (CurrentSettings.ExportFormatName = "") Then
                exportPath = ""
            End If
            ' listcollectionName goes into ListTemplate and groupByColumn into GroupByColumn,
            ' matching the constructor's field order.
            ExportedReportRecords.Add(New ExportedReport(ReportName, URI, scope, listcollectionName, CriteriaString, groupByColumn, datevalue, exportPath, exportFormat, publishURL, publishFormat, editAction, printerName, logFile, runMessage, emailRecipients, attachmentFormat))

            ' The form is notified after the record is added, so it can show the new entry.
            My.Forms.Frm_SPScheduleList.AddModifiedDetails()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "DumpExportedReportDetails()", ex.Message)
        End Try
    End Sub

    Private Function GetExportFormat() As String

        Dim val As String = ""

        ' Display names must match exactly, including case and spacing; anything else gives an
        ' empty result, which ExportReport2 treats as no export. TIFF maps to "tiff" and web page
        ' to "html".
        Select Case CurrentSettings.ExportFormatName

            Case "Microsoft Access (*.mdb)"

                val = "mdb"

            Case "PDF - Portable Document Format (*.pdf)"

                val = "pdf"

            Case "TIFF - (*.TIF, *.TIFF)"

                val = "tiff"

            Case "CSV (Comma Delimited) (*.csv)"

                val = "csv"

            Case "Microsoft Excel (*.xls)"

                val = "xls"

            Case "Web Page (*.htm, *.html)"

                val = "html"

        End Select

        ' Logged only when no delivery option of any kind is set; the empty value is returned
        ' either way.
        If val = "" And CurrentSettings.PublishFormatName = "" And CurrentSettings.AttachmentFormatName = "" AndAlso CurrentSettings.PrinterName.Length() = 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetExportFormat()", " Unable to proceed. Missing of delivery option." + vbTab + CurrentSettings.ReportName)
        End If
        Return val

    End Function

    Private Function GetPublishFormat() As String

        Dim val As String = ""

        ' Uses the same name-to-extension mapping as GetExportFormat, applied to
        ' PublishFormatName.
        Select Case CurrentSettings.PublishFormatName

            Case "Microsoft Access (*.mdb)"

                val = "mdb"

            Case "PDF - Portable Document Format (*.pdf)"

                val = "pdf"

            Case "TIFF - (*.TIF, *.TIFF)"

                val = "tiff"

            Case "CSV (Comma Delimited) (*.csv)"

                val = "csv"

            Case "Microsoft Excel (*.xls)"

                val = "xls"

            Case "Web Page (*.htm, *.html)"

                val = "html"

        End Select

        If val = "" And CurrentSettings.PublishFormatName = "" AndAlso CurrentSettings.PrinterName.Length() = 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetPublishFormat()", " Unable to proceed. Missing of delivery option." + vbTab + CurrentSettings.ReportName)
        End If

        Return val

    End Function

    Private Function GetAttachmentFormat() As String

        Dim val As String = ""

        ' Uses the same mapping again, applied to AttachmentFormatName; an empty result is logged
        ' every time it occurs.
        Select Case CurrentSettings.AttachmentFormatName

            Case "Microsoft Access (*.mdb)"

                val = "mdb"

            Case "PDF - Portable Document Format (*.pdf)"

                val = "pdf"

            Case "TIFF - (*.TIF, *.TIFF)"

                val = "tiff"

            Case "CSV (Comma Delimited) (*.csv)"

                val = "csv"

            Case "Microsoft Excel (*.xls)"

                val = "xls"

            Case "Web Page (*.htm, *.html)"

                val = "html"

        End Select

        If val = "" Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetAttachmentFormat()", " Attachment format is empty." + vbTab + CurrentSettings.ReportName)
        End If

        Return val

    End Function

    Private Function ProcessCriteriaString(ByVal criteriastring As String, ByVal reportName As String) As String

        Dim fieldTypeName As String = ""
        Dim criteriaListItem() As String
        Dim AND_OR As String = ""
        Dim dateString As String = ""
        Dim ssting As String = ""
        Dim FieldName As String = ""
        Dim FieldDataType As String = ""
        Dim conditionOperator As String = ""
        Dim CriteriaValue As String = ""
        Dim sqlStatement As String = ""
        Dim scopeText As String
        Dim numericValue As Decimal

        Try

            ' Each CRLF-separated line becomes one SQL condition, and a line that
            ' ParseCriteriaString cannot parse is appended unchanged.
            criteriaListItem = Split(criteriastring, vbCrLf)
            ssting = ""
            For lstItemCount As Integer = 0 To UBound(criteriaListItem)
                If ParseCriteriaString(criteriaListItem(lstItemCount), AND_OR, FieldDataType, FieldName, conditionOperator, CriteriaValue, dateString) = True Then
                    ' Text operators become LIKE patterns: "starts with" abc gives LIKE abc%,
                    ' "ends with" gives %abc and "contains" gives %abc%. Only "does not contain"
                    ' also turns * and ? into % and _. Other operators pass through as written.
                    Select Case LCase(conditionOperator)
                        Case "starts with"
                            CriteriaValue = CriteriaValue & "%"
                            conditionOperator = "Like"
                        Case "does not start with"
                            CriteriaValue = CriteriaValue & "%"
                            conditionOperator = "Not Like"
                        Case "ends with"
                            CriteriaValue = "%" & CriteriaValue
                            conditionOperator = "Like"
                        Case "does not end with"
                            CriteriaValue = "%" & CriteriaValue
                            conditionOperator = "Not Like"
                        Case "contains"
                            conditionOperator = "Like"
                            CriteriaValue = "%" & CriteriaValue & "%"
                        Case "does not contain"
                            conditionOperator = "Not Like"
                            CriteriaValue = Replace(Replace(CriteriaValue, "*", "%"), "?", "_")
                            CriteriaValue = "%" & CriteriaValue & "%"
                    End Select

                    ' The field type is looked up against the report's own SQL for every line;
                    ' monthly-usage reports use the hit-date lookup instead.
                    scopeText = GetReportScope(reportName)
                    sqlStatement = CStr(General.ScheduleUtility.BuildCreateSQLStatement(scopeText, reportName))
                    If General.ReportHelper.IsSTSUsageEventID(reportName) Then
                        fieldTypeName = General.ReportHelper.GetHitDateDiffValue(FieldName)
                    Else
                        fieldTypeName = General.ScheduleUtility.GetCriteriaFieldType(scopeText, sqlStatement, FieldName)
                    End If

                    ' A line whose field type comes back empty, or is not one of the four handled
                    ' type names, is left out of the result.
                    If Not String.IsNullOrEmpty(fieldTypeName) Then
                        Select Case fieldTypeName
                            Case "System.String"
                                ssting = ssting & " " & AND_OR & " " & FieldDataType & " [" & FieldName & "] " & conditionOperator & Pelvera.Office.Application.Text.StringFormat.Quotes(CriteriaValue) & dateString
                            Case "System.Int32", "System.Double"
                                ' Worked line: "AND ([Number of Items] > '10')" parses to "AND",
                                ' "(", "Number of Items", ">", "10" and ")". With an Int32 field,
                                ' 10 parses as a number and the output is " AND ( [Number of
                                ' Items] > 10 )". A value that does not parse is quoted instead,
                                ' with its apostrophes doubled.
                                If Decimal.TryParse(CriteriaValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, numericValue) Then
                                    ssting = ssting & " " & AND_OR & " " & FieldDataType & " [" & FieldName & "] " & conditionOperator & " " & CriteriaValue & " " & dateString
                                Else
                                    ssting = ssting & " " & AND_OR & " " & FieldDataType & " [" & FieldName & "] " & conditionOperator & " '" & Replace(CriteriaValue, "'", "''") & "' " & dateString
                                End If
                            Case "System.DateTime"
                                ssting = ssting & " " & AND_OR & " " & FieldDataType & " [" & FieldName & "] " & conditionOperator & " '" & Replace(CriteriaValue, "'", "''") & "' " & dateString
                            Case "System.Object"
                                ssting = ssting & " " & AND_OR & " " & FieldDataType & " [" & FieldName & "] " & conditionOperator & Pelvera.Office.Application.Text.StringFormat.Quotes(CriteriaValue) & dateString

                        End Select
                    End If
                Else
                    ssting = ssting & " " & criteriaListItem(lstItemCount)
                End If
            Next

        Catch ex As Exception
            ' Any exception discards every condition built so far, so BuildExportQuery then adds
            ' no WHERE clause.
            ssting = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "ProcessCriteriaString()- Unable to build the export query.", ex.Message)
        End Try

        Return ssting
    End Function

    Public Function GetFieldDataType2(ByVal reportCategory As String, ByVal sourceName As String, ByVal fieldName As String) As String

        Dim datatype As New Hashtable
        Dim val As String = ""

        Try

            ' The inputs themselves are written to the log before the lookup.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(reportCategory, sourceName, fieldName)
            Select Case reportCategory
                Case "Web Application", "WEBAPPLICATION"
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("reportCategory", reportCategory)
                    ' Each category maps three type names to a text list of bracketed field names;
                    ' a field matches when its bracketed name occurs anywhere in that text.
                    datatype.Add("Int32", "[Version]|[Port Number]|[Number of Content Databases]|[Number of Subwebs]|[Number of Users]|[Number of Groups]|[Number of Alerts]|[Send Notifications After (in days)]|[Number of Notifications Before Deletion]|[Recycle Bin Retention Period (in days)], [Second Stage Recycle Bin Quota (in percentage)],[Maximum Alerts],[Security Validation Timeout (in mins)],[Log Retention Period (in days)],[Recycle Bin Retention Period (in days)],[Second Stage Recycle Bin Quota (in percentage)],[Current Number of Sites],[Site Level Warning],[Maximum Number of Sites],[Data Source Time-out (in secs)],[Associations],[In Progress]")
                    datatype.Add("DateTime", "[Created Date],[Last Item Modified Date],[Last Content Modified Date],[Last Security Modified Date],[Visited Date]")
                    datatype.Add("Float", "[Current Storage Used (in MB)],[Storage Warning Level (in MB)],[Maximum Upload Size (in MB)],[Disk Size Required For Backup (in MB)],[Limit Response Size (in KB)],")
                Case "Site", "SITE"
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("reportCategory", reportCategory)
                    datatype.Add("Int32", "[Number of Subwebs],[Number of Users],[Number of Groups],[Number of Lists],[Number of Alerts],[Number of Content Types],[Number of Site Columns],[Total Hits],[Recent Month Hits],[Recent Day Hits],[Number of Items]")
                    datatype.Add("DateTime", "[Created Date],[Last Item Modified Date],[Recent Day],[Alert Time],[Created On],[Last Modified],[Last Item Deleted Date],[Occurred]")
                    datatype.Add("Float", "[Web Size (in MB)],[Size (in KB)],[Page Size (in KB)],[Total Size (in KB)],[Total Size (in MB)]")

                Case "List", "LIST"
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("reportCategory", reportCategory)
                    datatype.Add("Int32", "[Number of Folders],[Number of Items],[Number of Users],[Number of Columns],[Major Version Limit],[Major With Minor Version Limit],[Count],[Number of Versions],[Total Hits],[Recent Month Hits],[Last Accessed Day Hits],[Total Visit Count],[Item ID],[Visit Count]")
                    datatype.Add("DateTime", "[Created Date],[Last Modified Date],[Last Item Deleted Date],[Modified Date],[Deleted Date],[Checked Out Date],[Occurred],[Started On],[Last Run],[Due Date],[Last Accessed Day]")
                    datatype.Add("Float", "[List Size (in MB)],[Size (in MB)],[Latest Version],[Version ID]")

            End Select

            ' Adding the brackets makes "Number of Items" match only "[Number of Items]" as a
            ' whole name. A field found in none of the lists is treated as a string.
            fieldName = "[" + fieldName + "]"
            If datatype.Item("Int32").ToString().Contains(fieldName) Then
                val = "System.Int32"
            ElseIf datatype.Item("DateTime").ToString().Contains(fieldName) Then
                val = "System.DateTime"
            ElseIf datatype.Item("Float").ToString().Contains(fieldName) Then
                val = "System.Double"
            Else
                val = "System.String"

            End If


        Catch ex As Exception
            ' For a category not listed above, the table stays empty, the Int32 lookup throws, and
            ' "" is returned after the error is logged.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetFieldDataType()", ex.Message())

        Finally

            datatype = Nothing

        End Try


        Return val

    End Function


    Private Function BuildExportQuery(ByVal logQuery As String, ByVal sequenceNumber As Integer, Optional ByRef totalHitsCalculationQuery As String = "") As String

        Dim criteriaString As String = ""
        Dim fieldList As String
        Dim exportQuery As String = ""
        Dim dsn As String = ""
        fieldList = ""
        Dim exportFieldNames() As String = Nothing
        Dim orderbyField As String
        Dim eventIDString As String = ""

        Try
            If (IsAlternateSource = False) Then
                eventIDString = Trim(ScheduledTasks(sequenceNumber).ReportName)
                criteriaString = Trim(ScheduledTasks(sequenceNumber).Criteria)
            End If

            ' A monthly-usage report under its own name gets a fixed query over the hits table and
            ' no column list, so dsn stays empty and the GROUP BY step below never applies.
            If IsAlternateSource = False AndAlso General.ReportHelper.IsSTSUsageEventID(eventIDString) = True Then

                If Core.ReportHelper.SelectedMonths IsNot Nothing AndAlso Core.ReportHelper.SelectedMonths.Count > 0 Then
                    exportQuery = GetSTSReportDataQueryWithMonths(eventIDString, totalHitsCalculationQuery)
                End If
                orderbyField = ScheduledTasks(sequenceNumber).GroupByColumn

            Else

                If (IsAlternateSource = False) Then
                    eventIDString = Trim(ScheduledTasks(sequenceNumber).ReportName)
                    criteriaString = Trim(ScheduledTasks(sequenceNumber).Criteria)
                    ' The task's own field list comes from the report definition, while an
                    ' alternate source uses the selected fields with their lines turned into '|'
                    ' separators.
                    fieldList = General.ScheduleUtility.GetReportFieldNames(GetReportScope(eventIDString), eventIDString, True)
                Else
                    eventIDString = Trim(AlternateSourceName)
                    criteriaString = Trim(ScheduledTasks(sequenceNumber).Criteria)
                    fieldList = SelectedFieldList.Replace(vbCrLf, "|")
                End If
                orderbyField = ScheduledTasks(sequenceNumber).GroupByColumn

                If fieldList.Length > 0 Then
                    exportFieldNames = Split(fieldList, "|")
                    ' The group-by field is moved to the front. For the four log-based reports,
                    ' "Front-end Web Server" is taken out during the loop and put first
                    ' afterwards. Example: fields Site|Front-end Web Server|User, group User,
                    ' report Site User Logon give "[Front-end Web Server],[User],[Site]".
                    For jk As Integer = 0 To UBound(exportFieldNames)
                        If exportFieldNames(jk) = orderbyField Then
                            dsn = "[" & exportFieldNames(jk) & "]," & dsn
                        ElseIf ScheduledTasks(sequenceNumber).ReportName = "Site User Logon" Or ScheduledTasks(sequenceNumber).ReportName = "List Visits" Or ScheduledTasks(sequenceNumber).ReportName = "Page Visits" Or ScheduledTasks(sequenceNumber).ReportName = "Last Deleted Items (Library only)" Then
                            If exportFieldNames(jk) <> "Front-end Web Server" Then
                                dsn = dsn & "[" & exportFieldNames(jk) & "],"
                            End If
                        Else
                            dsn = dsn & "[" & exportFieldNames(jk) & "],"
                        End If
                    Next
                    If ScheduledTasks(sequenceNumber).ReportName = "Site User Logon" Or ScheduledTasks(sequenceNumber).ReportName = "List Visits" Or ScheduledTasks(sequenceNumber).ReportName = "Page Visits" Or ScheduledTasks(sequenceNumber).ReportName = "Last Deleted Items (Library only)" Then
                        dsn = "[Front-end Web Server]," & dsn
                    End If
                End If

                ' Every field adds a trailing comma, so the last one is cut off before the SELECT
                ' is built.
                If (dsn.EndsWith(",")) Then
                    dsn = Mid(dsn, 1, dsn.Length - 1)
                End If

                'get the criteria and form export query
                exportQuery = "SELECT " & dsn & " FROM " & Trim(logQuery)

            End If

            ' An empty query, for example a monthly-usage report with no selected months, is
            ' returned as it is, without criteria or grouping.
            If Not String.IsNullOrEmpty(exportQuery) Then

                If criteriaString.Length > 0 Then

                    If (IsAlternateSource = False) Then
                        criteriaString = ProcessCriteriaString(criteriaString, ScheduledTasks(sequenceNumber).ReportName)
                    Else
                        criteriaString = ProcessCriteriaString(criteriaString, AlternateSourceName)
                    End If

                    If criteriaString.Length > 0 Then
                        ' AND is used when "WHERE" appears anywhere in the upper-cased query, and
                        ' WHERE otherwise. The processed conditions are wrapped in one pair of
                        ' parentheses.
                        exportQuery = exportQuery & IIf(InStr(UCase(exportQuery), "WHERE") > 0, " AND ", " WHERE ") & " ( " & criteriaString & " )"
                    End If

                End If

                ' When the group-by name occurs inside the column list, the query is grouped by
                ' every selected column. Example: dsn "[Title],[Site URL]" with group Title
                ' appends " GROUP BY [Title],[Site URL]"; otherwise no grouping is added.
                If orderbyField.Length > 0 Then
                    'Group By 
                    If InStr(dsn, orderbyField) > 0 Then

                        If dsn <> "" Then
                            orderbyField = " GROUP BY " & dsn
                        End If

                        exportQuery = exportQuery & orderbyField
                    End If

                End If

            End If

        Catch ex As Exception
            ' On an exception the query as built so far is returned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "BuildExportQuery()- Unable to build the export query.", ex.Message())

        End Try
        Return exportQuery
    End Function

    Private Function GetExportQueryForSTSCustomReportFields(ByVal queryValueString As String, ByVal sequenceNumber As Integer, ByRef totlaHitsQueryString As String) As String

        Dim exportQuery As String = ""
        Dim criteriaString As String
        Dim fieldNames() As String
        Dim fieldListText As String
        Dim monthHitsColumn As String
        Dim totalHitsColumn As String
        Dim monthName As String
        Dim monthColumn As String
        Dim monthNumber As Integer

        Try
            totalHitsColumn = ""
            monthHitsColumn = ""
            criteriaString = ""
            criteriaString = Trim(ScheduledTasks(sequenceNumber).Criteria)

            fieldListText = SelectedFieldList.Replace(vbCrLf, "|")

            fieldNames = fieldListText.Split("|"c)

            ' A field named MonthN becomes the N-th selected month column, at index N-1, and a
            ' name containing "Current Month" counts as Month1. Example: Month3 with months M1,
            ' M2, M3 selects [M3] and adds it to the sum. Other fields are selected by name.
            For lp As Integer = 0 To fieldNames.Length() - 1
                Try
                    monthName = fieldNames(lp)
                    If monthName.StartsWith("Month") Then

                        If monthName.Contains("Current Month") Then
                            monthName = "Month1"
                        End If
                        monthColumn = ""
                        monthNumber = CInt(monthName.Substring(5))
                        monthColumn = CStr(Core.ReportHelper.SelectedMonths.Item(monthNumber - 1))
                        monthHitsColumn = monthHitsColumn & "[" & monthColumn & "],"
                        totalHitsColumn = totalHitsColumn & "[" & monthColumn & "]" & "+"
                    Else
                        monthHitsColumn = monthHitsColumn & "[" & monthName & "],"
                    End If

                Catch fieldEx As Exception
                    ' A bad month entry, such as a non-numeric suffix or an index past the
                    ' selected months, is logged and skipped, and the remaining fields still go
                    ' in.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "BuildExportQuery(), Building STSCustomFields, ", fieldEx.Message)
                End Try
            Next

            If totalHitsColumn.EndsWith("+") Then
                totalHitsColumn = totalHitsColumn.Remove(totalHitsColumn.Length - 1)
            End If
            ' Example: months [M1] and [M3] give " Update SiteMonthlyHitsTable Set [Total Hits]=
            ' ([M1]+[M3]) ", which ExportReport2 runs before the select. With no month fields the
            ' brackets stay empty.
            totalHitsColumn = " Update SiteMonthlyHitsTable Set [Total Hits]= (" & totalHitsColumn & ") "
            totlaHitsQueryString = totalHitsColumn

            If monthHitsColumn.EndsWith(",") Then
                monthHitsColumn = monthHitsColumn.Remove(monthHitsColumn.Length - 1)
            End If

            'get the criteria and form export query
            exportQuery = " SELECT " & monthHitsColumn & " FROM " & Trim(queryValueString)


            If criteriaString.Length > 0 Then
                ' Criteria are processed against AlternateSourceName, because ExportReport2 calls
                ' this builder only for an alternate monthly-usage source.
                criteriaString = ProcessCriteriaString(criteriaString, AlternateSourceName)
                If criteriaString.Length > 0 Then

                    exportQuery = exportQuery & IIf(InStr(UCase(exportQuery), "WHERE") > 0, " AND ", " WHERE ") & " ( " & criteriaString & " )"

                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetExportQueryForSTSCustomReportFields()- Unable to build the export query.", ex.Message())
        End Try
        Return exportQuery

    End Function

    Private Function GetSTSReportDataQueryWithMonths(ByVal eventID As String, Optional ByRef appendTotalHitsQuery As String = "") As String
        Dim counter As Integer
        Dim selectMonthList As String
        Dim totalCheckedCount As Integer = 0
        counter = 0
        selectMonthList = ""
        Dim totalHitsQuery As String = ""
        Dim reportQuery As String
        reportQuery = ""
        Dim appMonth As String
        Try

            selectMonthList = ""
            reportQuery = ""

            ' With no selected months both outputs stay empty, and ExportReport2 then reads
            ' nothing.
            If Core.ReportHelper.SelectedMonths IsNot Nothing AndAlso Core.ReportHelper.SelectedMonths.Count > 0 Then
                totalCheckedCount = Core.ReportHelper.SelectedMonths.Count - 1
                counter = 0

                Try
                    If totalCheckedCount = counter Or totalCheckedCount > counter Then
                        ' Each selected month is added to both the sum and the column list, in the
                        ' order of selection.
                        For lp As Integer = counter To totalCheckedCount
                            appMonth = ""
                            appMonth = "[" & Core.ReportHelper.SelectedMonths.Item(lp) & "]"
                            totalHitsQuery = totalHitsQuery & appMonth & "+"
                            selectMonthList = selectMonthList & "[" & Core.ReportHelper.SelectedMonths.Item(lp) & "],"
                        Next
                    End If
                Catch monthEx As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Schedule", "GetSTSReportDataQueryWithMonths()-Concatenate the selected months ", monthEx.Message)
                End Try

                If String.IsNullOrEmpty(totalHitsQuery) = False Then

                    If totalHitsQuery.EndsWith("+") Then
                        totalHitsQuery = totalHitsQuery.Remove(totalHitsQuery.Length - 1)
                    End If
                    totalHitsQuery = " Update SiteMonthlyHitsTable Set [Total Hits]= (" & totalHitsQuery & ") "
                    appendTotalHitsQuery = totalHitsQuery

                    If totalHitsQuery.EndsWith("+") Then
                        totalHitsQuery = totalHitsQuery.Remove(totalHitsQuery.Length - 1)
                    End If
                End If

                ' The fixed leading columns depend on the report, and any other monthly-usage name
                ' gets the list-level columns. Example: "Site Hits Summary - Monthly Usage" with
                ' months M1, M2 gives " SELECT [Web URL],[Web Title],[Total Hits], [M1],[M2] FROM
                ' SiteMonthlyHitsTable".
                If eventID = "Page Hits - Monthly Usage" Then
                    reportQuery = " SELECT [Web URL],[Web Title],[Page URL],[Last Accessed Date],[Total Hits]"
                ElseIf eventID = "Site Visitors - Monthly Usage" Then
                    reportQuery = " SELECT [Web URL],[Web Title],[User],[Last Accessed Date],[Total Hits]"
                ElseIf eventID = "Site Hits Summary - Monthly Usage" Then
                    reportQuery = " SELECT [Web URL],[Web Title],[Total Hits]"
                Else
                    reportQuery = " SELECT [Web URL],[Web Title],[List Name],[Total Hits]"
                End If

                If (String.IsNullOrEmpty(selectMonthList) = False) Then

                    If selectMonthList.EndsWith(",") Then
                        selectMonthList = selectMonthList.Remove(selectMonthList.Length - 1)
                    End If

                    reportQuery = reportQuery & ", " & selectMonthList

                End If

                reportQuery = reportQuery & " FROM SiteMonthlyHitsTable"

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Schedule", "GetSTSReportDataQueryWithMonths()", ex.Message())
        End Try

        Return reportQuery

    End Function

    Private Function ParseCriteriaString(ByVal StrCriteria As String, ByRef AND_OR As String, ByRef FieldDataType As String, ByRef FieldName As String, ByRef conditionOperator As String, ByRef CriteriaValue As String, ByRef Datediff As String) As Boolean
        ' Any runtime error jumps to flagerror and returns False, for example a line without ']'
        ' or without a quote, which makes Mid get a negative length. The caller then keeps the raw
        ' line.
        On Error GoTo flagerror
        Dim nostep As Integer
        Dim stopPosition As Integer = 0
        nostep = 0
        ' A leading AND or OR is recorded, and the first four characters of the line are dropped.
        If StrCriteria.StartsWith("AND") Then
            AND_OR = "AND"
            StrCriteria = Mid(StrCriteria, 5)
        ElseIf StrCriteria.StartsWith("OR") Then
            AND_OR = "OR"
            StrCriteria = Mid(StrCriteria, 5)
        Else
            AND_OR = ""
        End If
        nostep = nostep + 1
        Dim startPosition As Integer
        ' On a line that opens with '(', the text before the first '[' is kept as FieldDataType
        ' and put back before the field name, which keeps opening parentheses in place.
        If StrCriteria.StartsWith("(") Then
            startPosition = InStr(StrCriteria, "[")
            FieldDataType = Mid(StrCriteria, 1, startPosition - 1)
            StrCriteria = Mid(StrCriteria, startPosition)
        Else
            FieldDataType = ""
        End If
        nostep = nostep + 1
        ' The field name is the text between the first character and the first ']'.
        stopPosition = InStr(StrCriteria, "]")
        FieldName = Mid(StrCriteria, 2, stopPosition - 2)
        StrCriteria = Mid(StrCriteria, stopPosition + 1)
        nostep = nostep + 1
        stopPosition = 0
        ' The operator is the trimmed text before the first apostrophe, or before the first '#'
        ' when there is no apostrophe.
        stopPosition = InStr(StrCriteria, "'")
        If stopPosition = 0 Then stopPosition = InStr(StrCriteria, "#")
        conditionOperator = Trim(Mid(StrCriteria, 1, stopPosition - 1))
        StrCriteria = Mid(StrCriteria, stopPosition + 1)
        nostep = nostep + 1
        stopPosition = 0
        ' The value ends at the last apostrophe, so apostrophes inside the value survive; when
        ' there is none, the first '#' ends it.
        stopPosition = InStrRev(StrCriteria, "'")
        If stopPosition = 0 Then stopPosition = InStr(StrCriteria, "#")
        CriteriaValue = Mid(StrCriteria, 1, stopPosition - 1)
        nostep = nostep + 1
        ' Datediff is cleared when no text follows the closing quote, because
        ' ProcessCriteriaString reuses one dateString across all lines.
        If StrCriteria.Length > stopPosition Then
            Datediff = Trim(Mid(StrCriteria, stopPosition + 1))
        Else
            Datediff = ""
        End If
        nostep = nostep + 1


        ' For these fields the display texts are swapped for the fixed values below before the
        ' condition is built. Because CriteriaValue is a String, the date and the numbers are
        ' stored as text.
        Select Case FieldName
            Case "Last Compilation", "Last Rule Update"
                If CriteriaValue = "Not applicable" Then
                    CriteriaValue = DateTime.MinValue.AddSeconds(1)
                ElseIf CriteriaValue = "Not compiled" Then
                    CriteriaValue = DateTime.MinValue
                End If
            Case "% Space Used in Site Quota"
                If CriteriaValue = "NA" Then
                    CriteriaValue = -1
                End If
            Case "Maximum Alerts"
                If CriteriaValue = "Unlimited" Then
                    CriteriaValue = 2000000001
                End If
            Case "Security Validation Time-out (mins)"
                If CriteriaValue = "Never expires" Then
                    CriteriaValue = 50001
                End If
        End Select

        Return True
flagerror:
        Return False

    End Function

    Private Function GetReportFileName(ByVal reportCategory As String, ByVal reportCategoryCollection As String, ByVal reportCategoryName As String) As String

        Dim oParentWeb As SPWeb
        Dim strText As String = ""
        Dim oWeb As SPWeb = Nothing
        oParentWeb = Nothing
        Dim oWebApp As SPWebApplication
        Dim oListCol As SPListCollection

        Try
            ' List scope opens the web at the task URL up front, while the other scopes open what
            ' they need in their own branches.
            If reportCategory = "List" Then
                oWeb = (New SPSite(reportCategoryName)).OpenWeb()
            End If

            ' The result has three parts joined by "@#@": site title, parent site title, and
            ' web-application or list name. Web-application results start with "@#@@#@", which
            ' leaves the first two parts empty. NoParentSite, NoListName and NoWebApplicationName
            ' mark missing parts, and BuildReportName turns them into empty text.
            Select Case reportCategory

                Case "Web Application"

                    Select Case reportCategoryCollection

                        Case "Connected web application only"

                            ' "All" names no single web application, so the name part is marked as
                            ' missing.
                            If reportCategoryName = "All" Then

                                strText = "@#@@#@NoWebApplicationName"

                            Else

                                oWebApp = (New SPSite(reportCategoryName)).WebApplication

                                If Not (oWebApp Is Nothing) Then

                                    ' An administration web application gets its name from its
                                    ' default-zone URL instead of its Name property.
                                    If oWebApp.IsAdministrationWebApplication Then
                                        strText = "@#@@#@" & Core.ReportHelper.GetAdministrationWebApplicationName(oWebApp.GetResponseUri(SPUrlZone.Default).ToString())
                                    Else
                                        strText = "@#@@#@" & oWebApp.Name.ToString()
                                    End If

                                End If

                            End If

                        Case Else
                            strText = "@#@@#@" & "NoWebApplicationName"
                    End Select

                Case "Site"

                    Select Case reportCategoryCollection

                        Case "All sites in web application"

                            oWebApp = (New SPSite(reportCategoryName)).WebApplication

                            If Not (oWebApp Is Nothing) Then

                                If oWebApp.IsAdministrationWebApplication Then
                                    strText = "@#@@#@" & Core.ReportHelper.GetAdministrationWebApplicationName(oWebApp.GetResponseUri(SPUrlZone.Default).ToString())
                                Else
                                    strText = "@#@@#@" & oWebApp.Name.ToString()
                                End If

                            Else

                                strText = "@#@@#@" & "NoWebApplicationName"

                            End If
                        Case Else

                            oWeb = (New SPSite(reportCategoryName)).OpenWeb()

                            If Not (oWeb Is Nothing) Then
                                strText = oWeb.Title.ToString()
                                oParentWeb = oWeb.ParentWeb

                                If (Not (oParentWeb Is Nothing)) Then
                                    strText = strText & "@#@" & oParentWeb.Title.ToString() & "@#@" & "NoWebApplicationName"
                                Else
                                    strText = strText & "@#@" & "NoParentSite" & "@#@" & "NoWebApplicationName"
                                End If

                            End If

                    End Select

                Case "List"

                    If (Not (oWeb Is Nothing)) Then

                        Select Case reportCategoryCollection

                            Case "Connected list only"
                                oListCol = oWeb.Lists

                                If (Not (oListCol Is Nothing)) Then

                                    ' This matches the list whose web URL plus root folder URL
                                    ' equals the task URL, ignoring case. If no list matches, the
                                    ' result stays empty.
                                    For Each oList As SPList In oListCol

                                        If (LCase(oWeb.Url & "/" & oList.RootFolder.Url) = LCase(reportCategoryName)) Then
                                            strText = oWeb.Title.ToString()
                                            oParentWeb = oWeb.ParentWeb

                                            If (Not (oParentWeb Is Nothing)) Then
                                                strText = strText & "@#@" & oParentWeb.Title.ToString()
                                            Else
                                                strText = strText & "@#@" & "NoParentSite"
                                            End If

                                            strText = strText & "@#@" & oList.Title.ToString()
                                            oListCol = Nothing

                                        End If

                                    Next

                                End If

                            Case Else

                                strText = oWeb.Title.ToString()
                                oParentWeb = oWeb.ParentWeb

                                If (Not (oParentWeb Is Nothing)) Then
                                    strText = strText & "@#@" & oParentWeb.Title.ToString() & "@#@" & "NoListName"
                                Else
                                    strText = strText & "@#@" & "NoParentSite" & "@#@" & "NoListName"
                                End If

                        End Select

                    End If

            End Select

        Catch ex As Exception
            ' On an exception the text built so far is returned; if that text has fewer than three
            ' parts, the index 1 and 2 tokens in BuildReportName throw there.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetReportFileName", ex.Message.ToString())
        End Try

        Return strText
    End Function

    Private Function GetReportExportName(ByVal sequencenumber As Integer, ByVal repoCategory As String, ByVal reportCategoryName As String) As String

        Dim val As Integer

        Try
            ' Sequence 0 always adds a new entry starting at 1. Later sequences increment every
            ' entry holding this name and keep the last count, and a name not seen before starts
            ' at 1.
            If (sequencenumber = 0) Then
                ExportedReportNames.Add(CurrentSettings.ReportName)
                ExportedReportCounts.Add(1)
                val = 1
            Else

                If (ExportedReportNames.Contains(CurrentSettings.ReportName)) Then
                    For index As Integer = 0 To (ExportedReportNames.Count - 1)

                        If (ExportedReportNames(index) = CurrentSettings.ReportName) Then

                            ExportedReportCounts(index) += 1
                            val = ExportedReportCounts(index)

                        End If

                    Next
                Else
                    ExportedReportNames.Add(CurrentSettings.ReportName)
                    ExportedReportCounts.Add(1)
                    val = 1
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetReportExportName()", "Error in report name preparation")
        End Try

        ' BuildReportName is still called after an error, with the count left at 0.
        Return BuildReportName(val, repoCategory, reportCategoryName)

    End Function

    Private Function BuildReportName(ByVal sequencenumber As Integer, ByVal repoCategory As String, ByVal scopeSiteListName As String) As String

        Dim currentDate As String
        Dim reportCustomName As String = ""

        Try

            ' The parts are not zero-padded: month 3 and day 5 follow the year as "35", and
            ' 9:07:03 gives "973" after the dash.
            currentDate = Now.Year & Now.Month & Now.Day & "-" & Now.Hour & Now.Minute & Now.Second

            ' Example: Single File mode with scope "Site" and report "Site Summary" gives
            ' "Site-Site Summary".
            If (CurrentSettings.ExportMode = "Single File") Then
                reportCustomName = repoCategory & "-" & CurrentSettings.ReportName
            Else

                Dim strReportNameSplit() As String
                Dim intReportNamePath As Integer
                Dim reportNameValueLength As Integer
                ' Slots are indexed by a token's position in the pattern, counting empty pieces
                ' from repeated spaces, so only 31 positions fit. A longer pattern throws, the
                ' catch logs it, and an empty name is returned.
                Dim reportNames() As String = New String(30) {}

                intReportNamePath = 0
                strReportNameSplit = CurrentSettings.FileNamePattern.Split(New [Char]() {" "c})

                reportNameValueLength = -1
                For lcv As Integer = 0 To strReportNameSplit.Length - 1
                    ' An unknown token leaves its slot Nothing. VB compares Nothing as equal to ""
                    ' and concatenates it as nothing, so the token drops out of the name.
                    If strReportNameSplit(lcv) <> "" Then
                        reportNameValueLength = reportNameValueLength + 1
                        strReportNameSplit(reportNameValueLength) = strReportNameSplit(lcv)
                        intReportNamePath = lcv

                        Select Case strReportNameSplit(lcv)

                            Case "<ReportName>"

                                reportNames(lcv) = CurrentSettings.ReportName

                            Case "<WebApplicationName>"

                                ' The scope text from GetReportFileName is split on "@#@": index 0
                                ' is the site title, 1 the parent site and 2 the web-application
                                ' or list name.
                                Dim webappName() As String = scopeSiteListName.Split(New String() {"@#@"}, StringSplitOptions.None)

                                If (webappName(2) = "NoWebApplicationName") Then
                                    reportNames(lcv) = ""
                                Else
                                    reportNames(lcv) = webappName(2)
                                End If

                            Case "<SiteName>"

                                Dim siteName() As String = scopeSiteListName.Split(New String() {"@#@"}, StringSplitOptions.None)

                                reportNames(lcv) = siteName(0)

                            Case "<ListName>"

                                Dim listName() As String = scopeSiteListName.Split(New String() {"@#@"}, StringSplitOptions.None)

                                If (listName(2) = "NoListName") Then
                                    reportNames(lcv) = ""
                                Else
                                    reportNames(lcv) = listName(2)
                                End If

                            Case "<ParentSiteName>"

                                Dim parentSiteName() As String = scopeSiteListName.Split(New String() {"@#@"}, StringSplitOptions.None)

                                If (parentSiteName(1) = "NoParentSite") Then
                                    reportNames(lcv) = ""
                                Else
                                    reportNames(lcv) = parentSiteName(1)
                                End If

                            Case "<DateandTimeStamp>"

                                reportNames(lcv) = currentDate

                        End Select
                    End If
                Next

                ' Non-empty parts are joined by single spaces, with no space after the last slot.
                ' Example: pattern "<ReportName> <SiteName>", report "Site Summary" and scope
                ' "Team@#@Root@#@NoWebApplicationName" give "Site Summary Team".
                For lcv As Integer = 0 To intReportNamePath
                    If (lcv = intReportNamePath) Or (reportNames(lcv) = "") Then
                        reportCustomName = reportCustomName & reportNames(lcv)
                    Else
                        reportCustomName = reportCustomName & reportNames(lcv) & " "
                    End If
                Next

                reportCustomName = Trim(reportCustomName)
                ' When every token came out empty, the plain report name is used.
                If reportCustomName = "" Then
                    reportCustomName = CurrentSettings.ReportName
                End If
            End If

            General.ReportHelper.ValidateFileName(reportCustomName, True)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetReportName()", "Error in report name preparation", ex.Message.ToString())
        End Try
        Return reportCustomName

    End Function

    ''' <summary>
    ''' Publishes the exported file to the library.
    ''' </summary>
    Public Function PublishReportFile(ByVal exportPath As String, ByVal publishUrl As String, ByVal exportFormat As String, ByVal editAction As String, ByVal reportName As String) As Boolean

        ' An empty publish URL skips the upload and adds no warning.
        If publishUrl.Length > 0 Then
            UploadFiletoLibrary(exportPath, publishUrl, exportFormat, editAction, reportName)
        End If

    End Function

    ''' <summary>
    ''' Uploading the file to the library.
    ''' </summary>
    Private Sub UploadFiletoLibrary(ByVal exportpath As String, ByVal publishURL As String, ByVal fileExtension As String, ByRef editAction As String, ByRef reportName As String)
        Dim strBinaryContents As Byte() = Nothing
        Dim strFileLen As Double
        Dim strDestinationFilepath As String
        Dim ofolder As Microsoft.SharePoint.SPFolder
        Dim objStream As FileStream
        Dim canUpload As Boolean
        Dim isFileSaved As Boolean
        Dim objWeb As Microsoft.SharePoint.SPWeb = Nothing
        Dim objSite As Microsoft.SharePoint.SPSite = Nothing

        ofolder = Nothing
        canUpload = False
        strDestinationFilepath = ""
        isFileSaved = False

        ' reportName is ByRef, but PublishReportFile passes its own ByVal copy, so ExportReport2's
        ' name without extension is not changed.
        reportName = reportName & "." & fileExtension


        Try

            ' The whole file is read into memory first. If that fails, nothing is uploaded and
            ' PublishFailedNote is added below.
            objStream = File.OpenRead(exportpath)

            strFileLen = objStream.Length()
            ReDim strBinaryContents(CInt(strFileLen - 1))
            objStream.Read(strBinaryContents, 0, CInt(strFileLen))

            objStream.Close()
            canUpload = True

        Catch exc As Exception
            canUpload = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "UploadFiletoLibrary() - Unable to read content from the file", Err.Number & vbTab & Err.Description & vbTab & exportpath)
        End Try

        If canUpload Then
            Try

                'Create a webserver instance
                objSite = New Microsoft.SharePoint.SPSite(publishURL)
                objWeb = objSite.OpenWeb()

            Catch exc As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "UploadFiletoLibrary() - unable to connect", Err.Number & vbTab & Err.Description & vbTab & publishURL)
            End Try

            If Not objWeb Is Nothing Then
                Try

                    ' The publish URL serves both to open the site and as the folder path within
                    ' that web.
                    ofolder = objWeb.GetFolder(publishURL)

                Catch exc As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "UploadFiletoLibrary() - unable to connect the folder", Err.Number & vbTab & Err.Description & vbTab & publishURL)
                End Try
                Try

                    If ofolder.Exists Then
                        If ofolder.Url.Length > 0 Then
                            strDestinationFilepath = ofolder.Url & "/" & reportName

                            ' A new file is added directly, and an existing one is handled by
                            ' editAction. "Overwrite" deletes and re-adds it; "Create a new
                            ' version" adds over it unless it is checked out; "Do not overwrite"
                            ' leaves it and logs. Any other action saves nothing.
                            If objWeb.GetFile(strDestinationFilepath).Exists = False Then
                                objWeb.Files.Add(strDestinationFilepath, strBinaryContents, True)
                                isFileSaved = True

                            Else
                                Select Case editAction
                                    Case "Overwrite"
                                        If objWeb.GetFile(strDestinationFilepath).Exists Then
                                            objWeb.GetFolder(ofolder.Url).Files.Delete(reportName)
                                            objWeb.Files.Add(strDestinationFilepath, strBinaryContents, True)
                                            isFileSaved = True
                                            isFileSaved = True
                                        End If
                                    ' A checked-out file is left as it is, and the run gets
                                    ' PublishFailedNote.
                                    Case "Create a new version"
                                        If objWeb.GetFile(strDestinationFilepath).Exists Then
                                            If objWeb.GetFile(strDestinationFilepath).CheckOutStatus = SPFile.SPCheckOutStatus.None Then
                                                objWeb.Files.Add(strDestinationFilepath, strBinaryContents, True)
                                                isFileSaved = True
                                            Else
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "File '" & reportName & "' already exists in '" & publishURL & "' and is checked out. Please check-in the file and re-publish the report.")
                                            End If
                                        End If
                                    Case "Do not overwrite"
                                        If objWeb.GetFile(strDestinationFilepath).Exists = False Then
                                            objWeb.Files.Add(strDestinationFilepath, strBinaryContents, True)
                                            isFileSaved = True
                                        Else
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "File '" & reportName & "' already exists in '" & publishURL & "'", "UploadFiletoLibrary()")
                                        End If
                                End Select

                            End If
                        End If
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "UploadFiletoLibrary() - unable to connect the folder", Err.Number & vbTab & Err.Description & vbTab & publishURL)
                    End If

                Catch exc As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "UploadFiletoLibrary() - unable to publish the report", Err.Number & vbTab & Err.Description & vbTab & publishURL & vbTab & reportName)
                End Try
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "UploadFiletoLibrary() - unable to connect", Err.Number & vbTab & Err.Description & vbTab & publishURL)
            End If
        End If

        ' The web is closed and disposed before its site.
        If Not objWeb Is Nothing Then
            objWeb.Close()
            objWeb.Dispose()
            objWeb = Nothing
        End If

        If Not objSite Is Nothing Then
            objSite.Dispose()
            objSite = Nothing
        End If

        If Not ofolder Is Nothing Then
            ofolder = Nothing
        End If

        ' Every path that did not store the file adds PublishFailedNote, including read or
        ' connection failures and an existing file that was left in place.
        If isFileSaved = False Then
            If RunWarnings = "" Then
                RunWarnings = PublishFailedNote
            Else
                RunWarnings = RunWarnings & vbCrLf & PublishFailedNote
            End If
        End If
        System.GC.Collect()

    End Sub


    Private Sub GetTaskUserContext(ByVal jobName As String)

        ' Errors do not stop the method; instead Err.Number is checked and logged after each
        ' late-bound call.
        On Error Resume Next
        Dim user_context As String
        Dim v As Object = Nothing
        Dim isNotExist As Boolean
        Dim jdx As Object = Nothing
        Dim oSchdlr As Object = Nothing
        Err.Clear()
        ' The scheduler is a late-bound COM object created from its ProgID, so a missing or
        ' failing component shows up only as an Err value here.
        oSchdlr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        oSchdlr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        If Err.Number Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetTaskUserContext() - object creation for scheduler component", Err.Description)
        Else

            Err.Clear()
            v = oSchdlr.Job(jobName)
            If Err.Number Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetTaskUserContext()", Err.Description)
            Else
                'get the schedules object (jdx=1) from the job object
                jdx = v.Schedule(1)
                ' Without a first schedule the job's account is not read and TaskOwnerAccount is
                ' left unchanged.
                If Not jdx Is Nothing Then
                    isNotExist = False
                    Err.Clear()
                    ' A failed account read is logged, but TaskOwnerAccount is still set to
                    ' whatever user_context holds.
                    user_context = v.account

                    If Err.Number Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetTaskUserContext()", Err.Description & " - Unable to get the account information for the task '" & TaskName & "'. ")
                    End If
                    TaskOwnerAccount = user_context
                    Err.Clear()

                    If Not jdx Is Nothing Then
                        jdx = Nothing
                    End If
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "GetTaskUserContext()", "Unable to retrieve the schedule data")
                End If

            End If
        End If

        If Not v Is Nothing Then
            v = Nothing
        End If

        If Not oSchdlr Is Nothing Then
            oSchdlr = Nothing
        End If
        System.GC.Collect()

    End Sub

    Public Function GetReportScope(ByVal scope_type As String) As String
        Dim value As String = ""
        ' Names must match exactly, and several audit names use an en dash rather than a hyphen,
        ' so a hyphen gives no match. An unknown name returns an empty scope, which ExportReport2
        ' treats as an incomplete task.
        Select Case scope_type
            Case "Content Databases", "Data Retrieval Settings", "Page Visits", "Self Service Site Management", "Site Collection Administrators", "Site Collection Features", "Site Collection Quotas and Locks", "Site Collection Summary", "Site Collection Workflow Templates", "Web Application E-Mail Settings", "Web Application Features", "Web Application General Settings", "Web Application Summary", "Web Application Use Confirmation and Deletion", "Web Part Pages Security", "Web Application User Permissions", "Blocked File Types"
                value = "Web Application"
            Case "Alerts", "Audit - Deleted Sites", "Audit - Deleted Lists", "Audit - Search", "Audit - Group Created", "Audit - Group Deleted", "Audit - Group Member Added", "Audit - Group Member Deleted", "Audit - Page Visits", "Audit - Permissions Changed", "Audit - Permission Inheritance Changed", "Audit - Permission Level Added", "Audit - Permission Level Modified", "Audit - Permission Level Deleted", "List Templates", "Page Hits", "Site Columns", "Recycle Bin Summary", "Site Content Types", "Site Features", "Site Hits Summary", "Site Group Settings", "Site Permission Levels", "Site Summary", "Site Settings", "Site Security", "Site Visitors", "Site Permissions", "Web Parts", "Web Pages", "Web Parts Utilization", "Site User Logon", "Regional Settings", "Page Hits - Monthly Usage", "Site Visitors - Monthly Usage", "Site Hits Summary - Monthly Usage", "Invited Users - Feature Status"
                value = "Site"
            Case "Last Deleted Items", "Audit – Checked-In Items", "Audit – Checked-Out Items", "Audit – Copied Items", "Audit – Renamed Items", "Audit – Deleted Items", "Audit – Restored Items", "Audit – Profile Changed", "Audit – Visited Items", "Audit – Updated Items", "Checked Out Documents (Library only)", "File Types", "Last Modified Items", "List Folders Security", "List General Settings", "List Columns", "List Hits", "List Visits", "List Item Summary", "List Item Security", "List Views", "List Permissions", "List Summary", "List Workflow Settings", "List Workflow Status - Completed", "List Workflow Status - In Progress", "List Workflow Status - Not Started", "List Workflow Status - Failed", "List Workflow Status - Error Occurred", "List Workflow Status - Canceled", "Newly Added Items", "Added Items", "Modified Items", "Deleted Items", "Version History (Library only)", "List Activity", "List Hits - Monthly Usage"
                value = "List"
        End Select
        Return value
    End Function

    Public Function IsValidLibraryToPublish2(ByVal libraryPath As String)

        Dim isValid As Boolean = True
        Try

            If Trim(libraryPath) = "" Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "IsValidLibraryToPublish()", "Publish path should not be empty.")
                Return False
            End If

            ' Only absolute http or https URLs pass, compared case-insensitively after trimming;
            ' the rest of the URL is not checked here.
            If Not LCase(Trim(libraryPath)).StartsWith("http://") And Not LCase(Trim(libraryPath)).StartsWith("https://") Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "IsValidLibraryToPublish()", "Invalid URI. The format of the URL could not be determined.")
                Return False
            End If
            Return isValid

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "IsValidLibraryToPublish()", ex.Message)
            Return False
        End Try

    End Function

    Public Function VerifyWritePermissionOnFolder2(ByVal path As String) As Boolean

        Dim sw As IO.StreamWriter = Nothing
        Dim ret As Boolean = False
        Try
            ' A missing folder returns False without writing a log entry.
            If System.IO.Directory.Exists(path) Then
                ' Writing a probe file tests the write right; an existing file of that name in the
                ' folder is overwritten and then deleted.
                sw = New IO.StreamWriter(path & "\" & "TestFile.txt")
                ret = True
            End If

        Catch ex As Exception
            ret = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MODULENAME, "VerifyWritePermissionOnFolder()", "Access to the '" & path & "' is denied" & "-" & ex.Message())
        Finally
            If Not sw Is Nothing Then
                sw.Flush()
                sw.Close()
                sw = Nothing
            End If
        End Try
        ' The probe file is deleted only after Finally has closed the writer.
        If ret = True Then
            System.IO.File.Delete(path & "\" & "TestFile.txt")
        End If
        Return ret


    End Function

End Module
