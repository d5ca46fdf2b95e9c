' Runs an uninstall cleanup on a background thread and reports each step in a wizard page's label
' and progress bar. BeginCleanup locks the wizard's navigation and starts RunCleanup. RunCleanup
' first removes scheduled tasks whose names come from a task settings XML file. Only when that
' step reports success does it delete folders, settings files and product databases under the
' configuration path. Database work goes through OpenConnection2, ExecuteQuery2 and OpenQuery2,
' which log errors and return a default value instead of throwing. OpenConnection2 reads the
' server settings file, so the databases must be dropped before the settings folder is removed.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports [Shared]
Imports CleanupWizard

Namespace CleanupWizard2
''' <summary>
''' Wizard page that carries out the cleanup. It is also its own status source: it raises
''' ProcessStatusUpdate and handles that event itself to drive the label and progress bar.
''' </summary>
Friend Class CleanupProcessView
    Inherits FormView
    Implements IWizardViewTransition
    Implements IProcessStatusUpdatable

#Region "Class level declarations"
    ''' <summary>
    ''' Shared wizard options read throughout the cleanup: CleanUpTasks, DeleteExports and
    ''' UninstallProduct.
    ''' </summary>
    Private appData As SharedState
    ''' <summary>
    ''' Activated from RunCleanup's Finally block once the worker thread ends, whether or not the
    ''' cleanup succeeded.
    ''' </summary>
    Private targetFrame As IWizardActivator
    ''' <summary>
    ''' The three navigation flags start True. BeginCleanup clears them while work runs, and
    ''' RunCleanup sets only _supportsFinish back, so Back and Cancel stay disabled after cleanup.
    ''' </summary>
    Private _supportsCancel As Boolean = True
    Private _supportsFinish As Boolean = True
    Private _supportsBack As Boolean = True

#End Region

#Region "Constructor"
    Friend Sub New(ByVal name As String, ByVal PluginAppData As SharedState, ByVal targetFrom As IWizardActivator)
        MyBase.New(name)
        ' Points the WithEvents field at this instance so the handler below receives this class's
        ' own events. Without it, OnProcessStatusUpdate would raise to no listener and the label
        ' would never change.
        updatableObject = Me
        Me.appData = PluginAppData
        Me.targetFrame = targetFrom
        InitializeComponent()
    End Sub
#End Region

#Region "IWizardView overrides"
    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Office.Application.UI.IWizardView.SupportsCancel
        Get
            Return _supportsCancel
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Office.Application.UI.IWizardView.SupportsFinish
        Get
            Return Me._supportsFinish
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardView.SupportsBack
        Get
            Return Me._supportsBack
        End Get
    End Property

    ''' <summary>
    ''' The page never offers Next, so the user leaves it only through the buttons the flags above
    ''' allow.
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Office.Application.UI.IWizardView.SupportsNext
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Entry point called from the UI thread. Only errors raised while setting up or starting the
    ''' thread reach the Catch here; errors inside RunCleanup happen on the worker thread.
    ''' </summary>
    Public Sub BeginCleanup()
        Try
            CleanupProgress.Visible = True
            ' The flags are cleared before the invalidate request so the navigator reads the new
            ' values and disables the buttons for the length of the run.
            _supportsCancel = False
            _supportsFinish = False
            _supportsBack = False
            Me.Navigator.SendInvalidateRequest(Me)
            ' Repaints now so the progress bar and disabled buttons show before the long-running
            ' work begins.
            Me.Refresh()
            ' The work runs on a separate thread, so this method returns at once and the window
            ' keeps processing messages.
            Dim tr As New System.Threading.Thread(AddressOf Me.RunCleanup)
            tr.Start()

        Catch ex As Exception
            ' When there is an inner exception, its message is appended after a blank line under
            ' the outer message.
            Dim msg As String = String.Empty
            If ex.InnerException IsNot Nothing Then
                msg = vbCrLf & vbCrLf & ex.InnerException.Message
            End If
            MessageBox.Show(ex.Message & msg, "Admin Report Kit for SharePoint 2007 Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

#End Region
    ''' <summary>
    ''' Thread body started by BeginCleanup. The task step runs first; the file and database step
    ''' runs only when the task step returned True.
    ''' </summary>
    Public Sub RunCleanup()
        Try
            Dim result As Boolean = CleanScheduledTasks()
            If result Then
                CleanTaskEntries()
            End If
        Catch ex As Exception
            ' Wraps the failure with a general message and keeps the original as InnerException.
            Throw New ApplicationException("Could not complete the cleanup process", ex)
        Finally
            ' Runs on success and on failure, so the wizard can always be finished and the target
            ' frame is always activated.
            _supportsFinish = True
            targetFrame.Activate()
        End Try
    End Sub

#Region "Method: ScheduleTaskCleanup"
    ''' <summary>
    ''' Returns True when CleanUpTasks is off or the loop finished. It returns False only when an
    ''' exception escaped the loop; that exception is logged here and not rethrown.
    ''' </summary>
    Public Function CleanScheduledTasks() As Boolean
        ' Starts True, so the function returns True unchanged when CleanUpTasks is off and nothing
        ' is attempted.
        Dim bCleanScheduledTasks As Boolean = True
        Dim strTaskname As String
        Dim strTaskNames As String = String.Empty
        If appData.CleanUpTasks = True Then
            Try
                OnProcessStatusUpdate("Cleaning up scheduled tasks...")
                ' Gets a pipe-joined list such as "A|B". When the task file is missing the result
                ' is "", and Split returns a single empty entry. That entry still produces a
                ' status message but is skipped by the check below.
                strTaskNames = GetTasksFromDB2()
                For Each strTaskname In strTaskNames.Split("|"c)
                    OnProcessStatusUpdate(String.Format("Deleting scheduled task '{0}'", strTaskname))
                    ' IsTaskScheduled is checked here and checked again inside
                    ' DeleteScheduledTask, so each name is looked up twice before it is deleted.
                    If ((Not String.IsNullOrEmpty(strTaskname)) AndAlso (IsTaskScheduled(strTaskname) = True)) Then
                        DeleteScheduledTask(strTaskname)
                    End If
                Next
            Catch ex As Exception
                bCleanScheduledTasks = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanUpProcessView", "CleanScheduledTasks", ex.Message)
            End Try
        End If

        Return bCleanScheduledTasks
    End Function

    ''' <summary>
    ''' With CleanUpTasks this removes the Log folder, the product databases, the Export folder (only
    ''' with DeleteExports), PowerReports, the settings and the configuration file. Without CleanUpTasks
    ''' but with UninstallProduct, it drops every matching database and leaves the files alone.
    ''' </summary>
    Public Sub CleanTaskEntries()

        If appData.CleanUpTasks = True Then
            Dim strExportFileDirectory As String = ""
            Dim strPowerReportsFileDirectory As String = ""
            Dim strApplicationLogFileDirectory As String = ""
            Dim strApplicationSettingsDirectory As String = ""


            Try
                OnProcessStatusUpdate("Deleting tasks information...")
                ' All four folders sit under the shared configuration path. Only Export depends on
                ' a user option.
                strExportFileDirectory = System.IO.Path.Combine(SharedState.ConfigurationPath, "Export")

                strPowerReportsFileDirectory = System.IO.Path.Combine(SharedState.ConfigurationPath, "PowerReports")
                strApplicationLogFileDirectory = System.IO.Path.Combine(SharedState.ConfigurationPath, "Log")
                strApplicationSettingsDirectory = System.IO.Path.Combine(SharedState.ConfigurationPath, "ARKSPSettings")

                ' The log folder has its own Try, so a failure there is logged and the database
                ' and folder steps still run. The steps after it share the outer Try, so the first
                ' failure among them skips the rest.
                Try
                    If Directory.Exists(strApplicationLogFileDirectory) Then
                        Directory.Delete(strApplicationLogFileDirectory, True)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter().WriteToLog("CleanUpProcessView", "CleanTaskEntries-Log file Path", ex.Message, strApplicationLogFileDirectory)
                End Try

                ' Passing False drops only the database named exactly the product short name,
                ' unless UninstallProduct is set.
                DeleteAllApplicationDatabases2(False)

                If ((appData.DeleteExports = True) AndAlso (Directory.Exists(strExportFileDirectory))) Then
                    Directory.Delete(strExportFileDirectory, True)
                End If

                If (Directory.Exists(strPowerReportsFileDirectory)) Then
                    Directory.Delete(strPowerReportsFileDirectory, True)
                End If


                'Code added for Cleaning Up Server Setting file based on user option
                If appData.UninstallProduct = False Then
                        Dim files As String()
                        ' Without UninstallProduct, the four named settings files are kept and
                        ' every other file in the folder is deleted. Names are compared without
                        ' their extension, so "ServerSettings.xml" is kept and
                        ' "TaskProperties.xml" is deleted. Subfolders are not touched.
                        files = Directory.GetFiles(strApplicationSettingsDirectory)
                        Dim FilePath As String
                        Dim FileName As String
                        For Each FilePath In files
                            FileName = System.IO.Path.GetFileNameWithoutExtension(FilePath)
                            ' The empty Then branch is the keep case; only files that match none
                            ' of the four names reach File.Delete.
                            If FileName = "ServerSettings" Or _
                               FileName = "ApplicationLaunchSettings" Or _
                               FileName = "AuditSettingsUrlList" Or _
                               FileName = "IISLogFilesDirectory" Then

                            Else
                                File.Delete(FilePath)
                            End If
                        Next
                Else
                    ' With UninstallProduct the whole settings folder goes, ServerSettings.xml
                    ' included. The databases were already dropped above.
                    Directory.Delete(strApplicationSettingsDirectory, True)
                End If

                ' Removing the Configuration File in the commom app data folder
                If File.Exists(Path.Combine(SharedState.AppDataFolder, "ARKSP2007Configuration.xml")) Then
                    ' This configuration file lives in the common app data folder, not under the
                    ' configuration path.
                    File.Delete(Path.Combine(SharedState.AppDataFolder, "ARKSP2007Configuration.xml"))
                End If

                ' Directory.Delete without the recursive flag succeeds only on an empty folder, so
                ' the folder is removed here only when nothing, such as the settings files kept
                ' above, is left in it.
                If Directory.Exists(SharedState.ConfigurationPath) AndAlso Directory.GetFileSystemEntries(SharedState.ConfigurationPath).Length = 0 Then Directory.Delete(SharedState.ConfigurationPath)

                ' A non-recursive delete throws if the folder still holds anything. That exception
                ' goes to the outer Catch, and the user-folder step below is then skipped.
                If Directory.Exists(SharedState.AppDataFolder) Then Directory.Delete(SharedState.AppDataFolder)

                ' Removing the User App Data Folder

                If Directory.Exists(SharedState.ConfigurationPath) Then
                    Try
                        Dim directories() As String = Nothing
                        ' Subfolders are checked first and files only after that, so the folder is
                        ' removed only when both lists are empty.
                        directories = Directory.GetDirectories(SharedState.ConfigurationPath)
                        If directories.Length = 0 Then
                            Dim filesList() As String = Nothing
                            filesList = Directory.GetFiles(SharedState.ConfigurationPath)
                            If filesList.Length = 0 Then
                                Directory.Delete(SharedState.ConfigurationPath)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskCleaner.Startup", "CleanTaskEntries", "User Data Folder", ex.Message)
                    End Try
                End If

            Catch ex1 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanUpProcessView", "CleanTaskEntries", ex1.Message)
            Finally
                ' Runs on success and on failure. It moves the process-wide current directory to
                ' the Desktop folder, away from the removed folders.
                Environment.CurrentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            End Try
        ElseIf appData.UninstallProduct Then
            ' When CleanUpTasks is off but UninstallProduct is on, only the databases are removed.
            ' Passing True drops every database that matches the prefix.
            DeleteAllApplicationDatabases2(True)
        End If

    End Sub
    ''' <summary>
    ''' Lists databases whose names start with ProductInfo.ProductShortName. With SharedDBOnly every
    ''' listed database is dropped. Otherwise only the one named exactly the short name is dropped,
    ''' unless UninstallProduct is set. Example with short name "X" and databases "X" and "X_Site1":
    ''' False with UninstallProduct off drops only "X", and True drops both. Errors are logged, not
    ''' rethrown.
    ''' </summary>
    Public Function DeleteAllApplicationDatabases2(Optional ByVal SharedDBOnly As Boolean = False) As Boolean
        Dim bDeleteAllApplicationDatabases As Boolean = False
        Dim MSqlServerConnection As System.Data.SqlClient.SqlConnection = Nothing
        Dim TempDatabaseNameTable As DataTable = New DataTable()
        Dim databaseName As String = ""

        Try
            ' Connects to master rather than to a product database, so the connection is not using
            ' any database that is about to be dropped.
            MSqlServerConnection = OpenConnection2("master")
            If MSqlServerConnection IsNot Nothing Then
                If MSqlServerConnection.State = ConnectionState.Open Then
                    ' A LIKE prefix match on the product short name. With short name "X", the
                    ' databases "X", "X_Site1" and "XY" are all returned.
                    TempDatabaseNameTable = OpenQuery2("SELECT NAME from SYS.DATABASES where name like '" & ProductInfo.ProductShortName & "%'", MSqlServerConnection)
                    If TempDatabaseNameTable IsNot Nothing Then
                        If TempDatabaseNameTable.Rows.Count > 0 Then
                            For Each databaseRow As DataRow In TempDatabaseNameTable.Rows
                                ' The first column holds the database name. Empty names are
                                ' skipped below.
                                databaseName = CStr(databaseRow(0))
                                If Not String.IsNullOrEmpty(databaseName) Then
                                    If SharedDBOnly Then
                                        ExecuteQuery2("Use master Drop Database [" & databaseName & "]", MSqlServerConnection)
                                    Else
                                        If databaseName = ProductInfo.ProductShortName Or appData.UninstallProduct = True Then
                                            ExecuteQuery2("Use master Drop Database [" & databaseName & "]", MSqlServerConnection)
                                        End If
                                    End If
                                End If
                                ' Cleared each time round the loop, so a failed conversion on the
                                ' next row cannot reuse the previous name.
                                databaseName = ""
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter().WriteToLog("CleanUpProcessView", "DeleteAllApplicationDatabases()", ex.Message)
        Finally
            If TempDatabaseNameTable IsNot Nothing Then TempDatabaseNameTable = Nothing
            If MSqlServerConnection IsNot Nothing Then
                ' Closed in Finally, so the connection is released even when a drop fails partway
                ' through the list.
                MSqlServerConnection.Close()
                MSqlServerConnection = Nothing
            End If
        End Try
        Return bDeleteAllApplicationDatabases
    End Function

    ''' <summary>
    ''' Opens a SqlClient connection based on the stored parameters
    ''' </summary>
    ''' <param name="databaseName"> Database name</param>
    ''' <returns>Returns a sqlclient connection object</returns>
    ''' <remarks>This method will return an open connection object.</remarks>
    Public Shared Function OpenConnection2(ByVal databaseName As String) As System.Data.SqlClient.SqlConnection
        Dim sqlExecConnection As SqlConnection = Nothing
        Dim xmlFile As String = ""
        Dim DataSetInstance As New DataSet
        Dim serverName As String = ""
        Dim SQLAuthenticationMode As String = ""

        ' The columns are defined before ReadXml, so the table already has them when the file
        ' omits a field.
        Dim ConnTable As New DataTable("ServerParameters")
        Dim nv As NetworkCredential
        Dim uName As String
        Dim uPass As String
        Dim userName As String = ""
        Try
            ConnTable.Columns.Add("Server Name")
            ConnTable.Columns.Add("Authentication Mode")
            ConnTable.Columns.Add("Username")
            DataSetInstance.Tables.Add(ConnTable)
            xmlFile = System.IO.Path.Combine(SharedState.ConfigurationPath, "ARKSPSettings\ServerSettings.xml")
            If File.Exists(xmlFile) Then
                DataSetInstance.ReadXml(xmlFile)
                ConnTable = DataSetInstance.Tables("ServerParameters")
                If ConnTable Is Nothing Then
                    ' Exit Function returns the still-Nothing connection, and the Finally block
                    ' runs first.
                    Exit Function
                Else
                    ' Only the first row is used. With no rows the mode stays empty, neither
                    ' branch below matches, and Nothing is returned.
                    If ConnTable.Rows.Count > 0 Then
                        serverName = CStr(ConnTable.Rows(0)("Server Name"))

                        SQLAuthenticationMode = CStr(ConnTable.Rows(0)("Authentication Mode"))

                        userName = CStr(ConnTable.Rows(0)("Username"))
                    End If
                    ' The mode must match "SQL Authentication" or "Windows Authentication"
                    ' exactly; any other value yields no connection.
                    If SQLAuthenticationMode = "SQL Authentication" Then

                        ' SQL logins come from the password store, looked up by the username read
                        ' from the settings file.
                        If (PasswordStore.IsStored(userName)) Then
                            nv = CType(PasswordStore.GetProfile(userName), System.Net.NetworkCredential)
                            uName = nv.UserName 'login for SQL 
                            uPass = nv.Password 'password for SQL 

                            sqlExecConnection = New SqlConnection("Data Source=" & serverName & ";" & "Initial catalog=" & databaseName & ";" & "uid=" & uName & ";pwd=" & uPass & "")
                            sqlExecConnection.Open()
                        Else
                        ErrorLog.ActiveErrorLogWriter().WriteToLog("CleanUpProcessView", "OpenConnection()", "Stored profile for the username '" & userName & "' not available.")
                            Exit Function
                        End If
                    Else
                        If SQLAuthenticationMode = "Windows Authentication" Then
                            ' Integrated security connects as the Windows identity the process
                            ' runs under.
                            sqlExecConnection = New SqlConnection("Data Source=" & serverName & ";" & "Initial catalog=" & databaseName & ";" & "Integrated Security=True")
                            sqlExecConnection.Open()
                        End If
                    End If
                End If
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanUpProcessView", "OpenConnection()", [String].Concat("XML file ", xmlFile, " is not available and Database connection cannot be established."))
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanUpProcessView", "OpenConnection()", ex.Message)
        Finally
            ConnTable = Nothing
            DataSetInstance = Nothing

        End Try
        Return sqlExecConnection
    End Function

    ''' <summary>
    ''' Executes the query
    ''' </summary>
    ''' <param name="queryString">Query string.</param>
    ''' <param name="databaseConnection">Database connection object.</param>
    ''' <param name="CallingfunctionName">The Function Name in which this function is invoked.</param>
    ''' <returns>Returns Boolean</returns>
    ''' <remarks>This method will execute the query having no output. Eg: Insert, Update, Create etc.</remarks>
    Public Shared Function ExecuteQuery2(ByVal queryString As String, ByRef databaseConnection As SqlConnection, Optional ByVal CallingfunctionName As String = "") As Boolean
        Dim SqlCmd As New System.Data.SqlClient.SqlCommand()
        Dim bExecuteQuery As Boolean = False

        Try
            If databaseConnection IsNot Nothing AndAlso databaseConnection.State = ConnectionState.Open Then
                SqlCmd.CommandText = queryString
                SqlCmd.Connection = databaseConnection
                SqlCmd.ExecuteNonQuery()
                bExecuteQuery = True
                SqlCmd.CommandText = ""
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanUpProcessView", "ExecuteQuery()", ex.Message & "-" & queryString, "Calling Function-" & CallingfunctionName)
        Finally
            If SqlCmd IsNot Nothing Then SqlCmd = Nothing
        End Try
        Return bExecuteQuery
    End Function

    ''' <summary>
    ''' Executes the query 
    ''' </summary>
    ''' <param name="queryString">Quesry string.</param>
    ''' <param name="databaseConnection">Database connection object.</param>
    ''' <param name="CallingFunctionName">The Function Name in which this function is invoked.</param>
    ''' <returns>Returns a DataTable containing the resultset.</returns>
    ''' <remarks>This method will execute the query having resultset. Eg: Select except Select Into queries.</remarks>
    Public Shared Function OpenQuery2(ByVal queryString As String, ByRef databaseConnection As SqlConnection, Optional ByVal CallingFunctionName As String = "") As DataTable
        ' Starts as an empty table that is returned on failure or when the connection is closed.
        ' The result is therefore never Nothing: callers see zero rows instead.
        Dim dt As New DataTable
        Dim daFeed As System.Data.SqlClient.SqlDataAdapter
        Try
            If databaseConnection IsNot Nothing AndAlso databaseConnection.State = ConnectionState.Open Then
                daFeed = New SqlDataAdapter(queryString, databaseConnection)
                daFeed.Fill(dt)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanUpProcessView", "OpenQuery()", ex.Message & " - " & queryString)
        Finally
            daFeed = Nothing
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Joins the non-null "Task Name" values from the task properties file with "|". Rows "A",
    ''' null, "B" build "|A|B", and the leading pipe is then removed to give "A|B". A missing file
    ''' gives "".
    ''' </summary>
    Public Function GetTasksFromDB2() As String
        Dim oDatSet As New DataSet
        Dim oDT As New DataTable("TaskProperties")
        Dim TaskNames As String = ""

        Dim TasksXMLFile As String = ""

        Try
            TasksXMLFile = System.IO.Path.Combine(SharedState.ConfigurationPath, "ARKSPSettings\TaskProperties.xml")

            If File.Exists(TasksXMLFile) Then
                AdminReport.ReportTableManager.AddTaskScheduleColumns(oDT)
                oDatSet.ReadXml(TasksXMLFile)
                oDT = oDatSet.Tables("TaskProperties")
                If oDT IsNot Nothing AndAlso oDT.Rows.Count >= 1 Then
                    For Each row As DataRow In oDT.Rows
                        If Not IsDBNull(row("Task Name")) Then
                            TaskNames = CStr(TaskNames & "|" & row("Task Name"))
                        End If
                    Next
                End If
                If oDT IsNot Nothing Then oDT = Nothing
                If oDatSet IsNot Nothing Then oDatSet = Nothing
            End If

            If TaskNames.StartsWith("|") Then
                ' Mid is 1-based, so starting at position 2 drops only the leading pipe.
                TaskNames = Mid(TaskNames, 2, Len(TaskNames))
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanUpProcessView", "GetTasksFromDB()", ex.Message)
        End Try
        Return TaskNames
    End Function

#End Region

#Region " Scheduled Tasks "
    ''' <summary>
    ''' Uses On Error Resume Next, so a failing late-bound COM call moves on to the next statement.
    ''' Each step reads Err.Number to decide whether the next step may run.
    ''' </summary>
    Public Function DeleteScheduledTask(ByRef TaskName As String, Optional ByVal bDisplayErrors As Boolean = False) As Boolean

        On Error Resume Next
        Dim lRet As Boolean
        Dim SchedulerObject As Object = Nothing
        Dim SchedulerStatus As Object = Nothing
        Dim sStatus As String = ""
        Dim bProceed1 As Boolean
        Dim bProceed2 As Boolean
        Dim SchedStatus As String = ""

        lRet = True
        bProceed1 = True
        bProceed2 = True

        ' When the task is not found, no scheduler object is created and nothing is deleted.
        If IsTaskScheduled(TaskName) = True Then
            '1. Create jobscheduler instance

            Err.Clear()
            ' Creates the scheduler through late-bound COM. If creation fails, bProceed1 stays
            ' False and every later step is skipped.
            SchedulerObject = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            If Err.Number <> 0 Then
                bProceed1 = False

            End If

            If bProceed1 = True Then
                'Configure job scheduler
                '2. Configure Scheduler properties
                Err.Clear()
                ' Uses the same handle value that IsTaskScheduled sets before its lookup.
                SchedulerObject.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
                If Err.Number <> 0 Then
                    bProceed1 = False

                End If
            End If

            If bProceed1 = True Then
                Err.Clear()
                ' Fetches the job for the task. If that fails, the error text is shown in a
                ' message box and the delete is skipped.
                SchedulerStatus = SchedulerObject.Job(TaskName)

                If Err.Number <> 0 Then
                    'if this fails then a problem exist with the job scheduler
                    sStatus = Err.Description
                    'Display an error message
                    MessageBox.Show(sStatus, ProductInfo.GetProductDetails().ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    bProceed1 = False

                End If

                'now the status string needs to be extracted
                SchedStatus = Trim(SchedulerStatus.Status.ToString.Replace("SCHED_S_TASK_", ""))
            End If

            ' The task is deleted only when creation, configuration and job lookup all succeeded.
            If bProceed2 = True Then
                If bProceed1 = True Then
                    'Delete task
                    Err.Clear()
                    SchedulerObject.DeleteTask(TaskName)
                    If Err.Number <> 0 Then
                        bProceed2 = False

                    End If
                End If
            End If
        Else
            bProceed1 = False

        End If
        If Not SchedulerObject Is Nothing Then
            SchedulerObject = Nothing
        End If

        If Not SchedulerStatus Is Nothing Then
            SchedulerStatus = Nothing
        End If
        Return lRet
    End Function
    ''' <summary>
    ''' Returns True when the scheduler's task list contains the name. Any COM failure leaves the
    ''' result False, so the task is treated as not scheduled.
    ''' </summary>
    Private Function IsTaskScheduled(ByVal TaskName As String) As Boolean
        On Error Resume Next

        Dim SchedulerObject As Object = Nothing
        Dim CurrentTasks As Object = Nothing

        Dim sCurName As Object = Nothing
        Dim i As Integer
        Dim msgBoxDesc As String = ""
        Dim bDisplayErrors As Boolean = False
        Dim TaskScheduled As Boolean = False
        Err.Clear()

        SchedulerObject = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        If Err.Number <> 0 Then
            If bDisplayErrors = True Then
                msgBoxDesc = Err.Description
                Call MsgBox(msgBoxDesc, vbExclamation Or vbOKOnly, ProductInfo.GetProductDetails().ProductTitle)
            End If
        Else
            'Configure job scheduler
            '2. Configure Scheduler properties
            Err.Clear()
            SchedulerObject.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

            If Err.Number <> 0 Then

                If bDisplayErrors = True Then
                    msgBoxDesc = Err.Description

                    Call MsgBox(msgBoxDesc, vbExclamation Or vbOKOnly, ProductInfo.GetProductDetails().ProductTitle)
                End If
            Else
                Err.Clear()

                ' GetTasks returns an array of task names, and sCurName is passed for the
                ' scheduler to fill. A nonzero Err.Number here means the list could not be read.
                CurrentTasks = SchedulerObject.GetTasks(sCurName)

                If Err.Number <> 0 Then
                    'Scheduler assigned its status string to the variable provided.
                    msgBoxDesc = Err.Description

                    If bDisplayErrors = True Then
                        Call MsgBox(msgBoxDesc, vbExclamation Or vbOKOnly, ProductInfo.GetProductDetails().ProductTitle)

                    End If

                Else
                    ' The scheduler lists names with a ".job" suffix, so "Backup" is compared as
                    ' "Backup.job". TaskName is ByVal, so the caller's string keeps its original
                    ' value.
                    If Not TaskName.EndsWith(".job") Then
                        TaskName = TaskName & ".job"
                    End If
                    'Assignment of display strings to charlist
                    If Not CurrentTasks Is Nothing Then
                        For i = 0 To UBound(CurrentTasks)
                            ' The comparison ignores case: "backup.JOB" matches "Backup.job". The
                            ' loop stops at the first match.
                            If LCase(CurrentTasks(i)) = LCase(TaskName) Then
                                TaskScheduled = True
                                Exit For
                            End If


                        Next i
                    End If
                End If
            End If
        End If
        If Not CurrentTasks Is Nothing Then
            CurrentTasks = Nothing
        End If
        If Not SchedulerObject Is Nothing Then
            SchedulerObject = Nothing
        End If
        If Not sCurName Is Nothing Then
            sCurName = Nothing
        End If
        Return TaskScheduled
    End Function
#End Region

#Region "ProcessStatusUpdate Interface Implementation"
    ''' <summary>
    ''' WithEvents field assigned Me in the constructor, so this class receives the events it raises
    ''' itself.
    ''' </summary>
    Private WithEvents updatableObject As IProcessStatusUpdatable

    ''' <summary>
    ''' Shows the status text and repaints the label at once, then moves the progress bar to the
    ''' reported percentage.
    ''' </summary>
    Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
        Me.CleanupProcessLabel.Text = e.StatusText
        Me.CleanupProcessLabel.Refresh()
        Me.CleanupProgress.Value = e.PercentageCompleted
    End Sub

    Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Implements IProcessStatusUpdatable.ProcessStatusUpdate

    ''' <summary>
    ''' Status-only overload that passes just the text to the event arguments. The cleanup methods
    ''' use this one.
    ''' </summary>
    Public Overloads Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText))
    End Sub
    ''' <summary>
    ''' Overload that passes the status text and a completion percentage for the progress bar.
    ''' </summary>
    Public Overloads Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, percentageCompleted))
    End Sub

#End Region
End Class
End Namespace
