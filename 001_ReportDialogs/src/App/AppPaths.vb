' The application layer of the main program (AppPaths): paths, product identity and licence,
' the settings file, connections and mail. Its members hand on to the shared application layer
' (007 AdminReport.AppCommon, DatabaseUtilities, ReportTableManager; 009 AppCore, DatabaseManager;
' 006 licence engine), which holds the same jobs under other names.
Imports AdminReport

Namespace Global.AppPaths
    Partial Public Module AppPaths

        ''' <summary>Product identity and licence state, read from the licence engine through 007.</summary>
        Public Class AppIdentity
            Public ProductName, ShortName, Version, Edition, CompanyName, PrimaryContact, CopyrightText As String
            Public LicenseType, LicenseTypeName, LicenseKey, LicensedTo, LicenceOrganization, LicenceMessage, EvaluationNote As String
            Public IsExpired, IsEvaluation As Boolean
            Public MaxEvaluationRows, EvaluationDay, EvaluationPeriodDays As Integer
            Public LoadingSettingsFromServer As String = "0"
            Public ReadOnly Property Title() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property ProductVersion() As String
                Get
                    Return Version
                End Get
            End Property
            Public ReadOnly Property ProductShortName() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property LicenseTypeCode() As String
                Get
                    Return LicenseType
                End Get
            End Property
            Public ReadOnly Property LicenseMessage() As String
                Get
                    Return LicenceMessage
                End Get
            End Property
            Public ReadOnly Property EvaluationMessage() As String
                Get
                    Return EvaluationNote
                End Get
            End Property
            Public ReadOnly Property MaxEvaluationRecords() As Integer
                Get
                    Return MaxEvaluationRows
                End Get
            End Property
            Public ReadOnly Property MaxRecordCount() As Integer
                Get
                    Return MaxEvaluationRows
                End Get
            End Property
            Public ReadOnly Property LicenceType() As LicenceKind
                Get
                    If IsEvaluation Then Return If(IsExpired, LicenceKind.TrialExpired, LicenceKind.Trial)
                    Return LicenceKind.Standard
                End Get
            End Property
            Public ReadOnly Property MessageTitle() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property ApplicationName() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property ApplicationTitle() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property ProductTitle() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property MsgTitle() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property ErrorCaption() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property InfoMessageText() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property __n13e3f93db889483b6d6fe96f() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property MessageBoxDefault() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property Heading() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property PowerReportingMessagefromResource() As String
                Get
                    Return ShortName
                End Get
            End Property
            Public ReadOnly Property ApplicationStartupPath() As String
                Get
                    Return StartupPath
                End Get
            End Property
            Public ReadOnly Property FolderPath() As String
                Get
                    Return StartupPath
                End Get
            End Property
        End Class

        Public Enum LicenceKind
            Trial
            TrialExpired
            Standard
            CompanyWide
            NFR
            Consulting
        End Enum

        Public Enum ExportEmailStatus
            ReportExported
            ReportExportEmailedSuccessfully
            ReportEMailedSuccessfully
            ReportEMailJobCreationSuccess
            ReceipentListEmpty
        End Enum

        ''' <summary>The application database and the connection string that reaches it.</summary>
        Public Class ConnectionInfo
            Public DatabaseName As String
            Public ServerName As String
            Public ConnectionString As String
            Public DatabasePath As String
            Public ARKSPTablesPath As String
            Public ReadOnly Property strSQLConnection() As String
                Get
                    Return ConnectionString
                End Get
            End Property
        End Class

        Private _identity As AppIdentity

        ''' <summary>
        ''' Reads the product details and the licence state once (007 AppCommon, which asks the licence
        ''' engine). Licence codes of 007: 1 trial by days, 2 expired, 3 trial by documents, 4 document
        ''' limit reached, 5 licensed, else not licensed; here 1 and 3 are evaluation, 2 licensed and 0
        ''' no valid licence.
        ''' </summary>
        Public Function GetAppIdentity() As AppIdentity
            ' The identity is built only on the first call, and again after RefreshAppIdentity
            ' clears the cache; every other call returns the same AppIdentity instance, so a
            ' caller that changes one of its public fields changes it for all later callers too.
            If _identity Is Nothing Then
                ' An empty ProductCode is taken to mean the product details have not been loaded
                ' yet, so InitializeAppInfo runs only then; after a RefreshAppIdentity the details
                ' are normally already loaded and only the licence check is repeated.
                If String.IsNullOrEmpty(AppCommon.ProductInfo.ProductCode) Then AppCommon.InitializeAppInfo()
                ' The licence check runs before ProductInfo is copied below, so any licence
                ' details it updates are what the copy sees.
                AppCommon.CheckEvaluationLicense(False)
                ' Everything below reads from this one snapshot of AppCommon.ProductInfo.
                Dim info As AppCommon.ProductDetails = AppCommon.ProductInfo
                Dim id As New AppIdentity
                id.ProductName = info.ProductFullName
                id.ShortName = AppCommon.ProductAcronym
                id.Version = info.ProductVersion
                id.Edition = info.Edition
                ' CompanyName and PrimaryContact both come from the same ContactInfo value.
                id.CompanyName = info.ContactInfo
                id.PrimaryContact = info.ContactInfo
                id.CopyrightText = info.Copyright
                ' If(x, "") turns Nothing into an empty string, so LicenseKey, LicensedTo and
                ' LicenceMessage are never Nothing, and the two copies taken from them
                ' (LicenceOrganization, EvaluationNote) are never Nothing either.
                id.LicenseKey = If(info.LicenseId, "")
                id.LicensedTo = If(info.LicenseHolder, "")
                id.LicenceOrganization = id.LicensedTo
                id.LicenceMessage = If(info.EvaluationMessage, "")
                id.EvaluationNote = id.LicenceMessage
                id.MaxEvaluationRows = info.MaxRecords
                ' EvaluationDay is always 0 here; the days left of a trial go to
                ' EvaluationPeriodDays instead.
                id.EvaluationDay = 0
                id.EvaluationPeriodDays = info.RemainingDays
                ' Folds the raw licence code of 007 into this layer's LicenseType. For example,
                ' raw "4" (document limit reached) gives LicenseType "3" with IsExpired True, and
                ' raw "5" gives "2". Any other value, including an empty code, gives "0".
                ' IsExpired stays False for codes "1", "3", "5" and "0".
                Select Case info.LicenseCode
                    Case "1", "2"
                        id.LicenseType = "1"
                        id.IsExpired = (info.LicenseCode = "2")
                    Case "3", "4"
                        id.LicenseType = "3"
                        id.IsExpired = (info.LicenseCode = "4")
                    Case "5"
                        id.LicenseType = "2"
                    Case Else
                        id.LicenseType = "0"
                End Select
                ' Only LicenseType "2" (raw code "5") counts as not evaluation. A "0" with no
                ' valid licence also sets IsEvaluation True, so the LicenceType property reports
                ' it as Trial.
                id.IsEvaluation = (id.LicenseType <> "2")
                ' A single-line If…Then…Else. "0" gives an empty name, "2" gives "License", and
                ' "1" or "3" give "Evaluation License".
                If id.LicenseType <> "0" Then id.LicenseTypeName = If(id.IsEvaluation, "Evaluation License", "License") Else id.LicenseTypeName = ""
                ' The cache is set only after every field is filled. If any step above throws,
                ' _identity stays Nothing and the next call tries again from the start.
                _identity = id
            End If
            Return _identity
        End Function

        ''' <summary>Forgets the identity read, so the next call asks the licence engine again.</summary>
        Public Sub RefreshAppIdentity()
            ' Only the cache is cleared. The next GetAppIdentity reruns the licence check, but it
            ' skips InitializeAppInfo while ProductCode is still set.
            _identity = Nothing
        End Sub

        Public Function __n616c1ae922792acb1c50e239() As AppIdentity
            ' Returns the same cached instance as GetAppIdentity.
            Return GetAppIdentity()
        End Function

        ''' <summary>Shows the About dialog with its licence state; at start-up with Start instead of Close.</summary>
        Public Sub ShowAboutDialog(ByVal owner As Form, ByVal logo As Bitmap, ByVal atStartUp As Boolean)
            ' The Using block disposes the modal form once ShowDialog returns, so each call builds
            ' a new AboutForm.
            Using about As New Global.ReportDialogs.AboutForm(atStartUp)
                about.ShowDialog(owner)
            End Using
        End Sub

        ''' <summary>Runs the licence engine's registration; True when it activated the product.</summary>
        Public Function ActivateProduct(ByVal showDialog As Boolean) As Boolean
            ' A new LicenseManager is made on each call; its registration window decides the
            ' outcome.
            Dim engine As New Licensing.LicenseManager()
            ' Any ActivationResult other than Success gives False.
            Dim activated As Boolean = (engine.ShowRegistration() = Licensing.LicenseManager.ActivationResult.Success)
            ' The cache is cleared whatever the outcome, so the next GetAppIdentity reads the
            ' licence state as it is after registration.
            RefreshAppIdentity()
            Return activated
        End Function

        ' Folders. The settings files lie in ARKSPSettings under the data folder (007 AppCommon.AppDataPath).
        Public Property AppDataPath() As String
            Get
                ' Loads the folder paths lazily the first time the data path is empty. Setting the
                ' property to "" therefore makes the next read load the paths again.
                If String.IsNullOrEmpty(AppCommon.AppDataPath) Then AppCommon.LoadAppDataFolderPaths()
                Return AppCommon.AppDataPath
            End Get
            Set(ByVal value As String)
                ' The setter writes straight into AppCommon, so every alias below and every caller
                ' of AppCommon.AppDataPath sees the new folder at once.
                AppCommon.AppDataPath = value
            End Set
        End Property
        ''' <summary>
        ''' Alias of AppDataPath, the data folder, not the program folder.
        ''' </summary>
        Public ReadOnly Property __nee363d17e4e9ed4a6acce666() As String
            Get
                Return AppDataPath
            End Get
        End Property
        Public ReadOnly Property ApplicationDataDirectory() As String
            Get
                Return AppDataPath
            End Get
        End Property
        Public ReadOnly Property ApplicationDataFolder() As String
            Get
                Return AppDataPath
            End Get
        End Property
        Public ReadOnly Property CommonAppDir() As String
            Get
                Return AppDataPath
            End Get
        End Property
        Public ReadOnly Property DataDirectory() As String
            Get
                Return AppDataPath
            End Get
        End Property
        Public ReadOnly Property UserDataDirectory() As String
            Get
                Return AppDataPath
            End Get
        End Property
        Public ReadOnly Property SettingsPath() As String
            Get
                Return AppDataPath
            End Get
        End Property
        Public ReadOnly Property DataFolder() As String
            Get
                Return AppDataPath
            End Get
        End Property
        ''' <summary>
        ''' The folder of the running executable, from Windows Forms. It differs from AppDataPath,
        ''' which is the data folder.
        ''' </summary>
        Public ReadOnly Property StartupPath() As String
            Get
                Return System.Windows.Forms.Application.StartupPath
            End Get
        End Property
        ''' <summary>
        ''' Program folder, from StartupPath.
        ''' </summary>
        Public ReadOnly Property ProgramFilesFolder() As String
            Get
                Return StartupPath
            End Get
        End Property
        ''' <summary>
        ''' Despite its name, this returns the data folder (AppDataPath), while AppPath below
        ''' returns the program folder; mixing the two up puts files in the wrong place.
        ''' </summary>
        Public ReadOnly Property ApplicationPath() As String
            Get
                Return AppDataPath
            End Get
        End Property
        ''' <summary>
        ''' Program folder, from StartupPath, unlike ApplicationPath above.
        ''' </summary>
        Public ReadOnly Property AppPath() As String
            Get
                Return StartupPath
            End Get
        End Property
        ''' <summary>
        ''' Data folder, from AppDataPath, not the executable's folder.
        ''' </summary>
        Public ReadOnly Property ExecutingLocation() As String
            Get
                Return AppDataPath
            End Get
        End Property

        ''' <summary>The application database of this machine (007 AppCommon.DataFolderName).</summary>
        Public ReadOnly Property DatabaseName() As String
            Get
                ' Read again on every access, so a change in AppCommon shows up in the next
                ' GetConnectionInfo.
                Return AppCommon.DataFolderName
            End Get
        End Property

        ''' <summary>The application database's connection string, from ServerSettings.xml and the stored profile.</summary>
        Public Function GetConnectionInfo() As ConnectionInfo
            ' Builds a new ConnectionInfo and reads the settings file again on every call; nothing
            ' is cached between calls.
            Dim info As New ConnectionInfo
            Dim server As String = "", mode As String = "", user As String = ""
            ' Only the server, the authentication mode and the user are taken from the file. The
            ' SQL password comes from the stored logon profile below, not from the file.
            ReadServerSettings("", server, mode, user)
            Dim builder As New System.Data.SqlClient.SqlConnectionStringBuilder
            builder.DataSource = server
            builder.InitialCatalog = DatabaseName
            ' Exact, case-sensitive match. Any other mode text, including an empty one, is treated
            ' as a SQL login with a user name.
            If mode = "Windows Authentication" Then
                builder.IntegratedSecurity = True
            Else
                builder.UserID = user
                Dim credential As System.Net.NetworkCredential = Pelvera.Office.Application.WindowsManagement.CredentialStore.GetCredentials(user)
                ' Without a stored credential for the user, no Password is set, and the connection
                ' string carries only the user ID.
                If credential IsNot Nothing Then builder.Password = credential.Password
            End If
            info.DatabaseName = DatabaseName
            info.ServerName = server
            ' For example, server "SQL01" with Windows authentication gives a string of the form
            ' "Data Source=SQL01;Initial Catalog=<DatabaseName>;Integrated Security=True".
            info.ConnectionString = builder.ConnectionString
            ' DatabasePath and ARKSPTablesPath hold the bare database name, not the connection
            ' string. Passed to DatabaseHelper.OpenConnection, which has no "=", they therefore go
            ' through OpenConnection2.
            info.DatabasePath = DatabaseName
            info.ARKSPTablesPath = DatabaseName
            Return info
        End Function

        ''' <summary>Reads ServerSettings.xml (007 AppCommon.ReadServerSettingsFromXml); "" is the data folder's file.</summary>
        Public Function ReadServerSettings(ByVal path As String, Optional ByRef server As String = "", Optional ByRef authMode As String = "", Optional ByRef user As String = "", Optional ByRef password As String = "", Optional ByRef smtp As String = "", Optional ByRef sender As String = "", Optional ByRef dirServer As String = "", Optional ByRef dirOption As String = "", Optional ByRef dirUser As String = "", Optional ByRef dirPassword As String = "", Optional ByRef truncDays As Integer = 2, Optional ByRef lastTruncDate As Date = #1/1/1111#, Optional ByRef truncDisabled As Boolean = False) As Boolean
            ' The settings are handed back through the ByRef arguments; the Boolean is whatever
            ' 007 returns.
            Return AppCommon.ReadServerSettingsFromXml(path, server, authMode, user, password, smtp, sender, dirServer, dirOption, dirUser, dirPassword, truncDays, lastTruncDate, truncDisabled)
        End Function

        ''' <summary>Writes one section of ServerSettings.xml (007 AppCommon.WriteServerSettingsToXml): 1 SQL server, 2 e-mail, 3 directory, 4 truncation.</summary>
        Public Function SaveServerSettings(ByVal path As String, ByVal statusUpdater As Pelvera.Office.Application.UI.ProcessStatusUpdater, ByVal settingType As Integer, ByVal server As String, ByVal authMode As String, ByVal user As String, ByVal password As String, Optional ByVal smtp As String = "", Optional ByVal sender As String = "", Optional ByVal dirServer As String = "", Optional ByVal dirOption As String = "", Optional ByVal dirUser As String = "", Optional ByVal dirPassword As String = "", Optional ByVal truncDays As Integer = 2, Optional ByVal lastTruncDate As Date = #1/1/1111#, Optional ByVal truncDisabled As Boolean = False) As Boolean
            ' settingType selects which section is written; values for the other sections are
            ' passed on as given.
            Return AppCommon.WriteServerSettingsToXml(path, statusUpdater, settingType, server, authMode, user, password, smtp, sender, dirServer, dirOption, dirUser, dirPassword, truncDays, lastTruncDate, truncDisabled)
        End Function

        Public Function ValidateEmailAddress(ByVal addresses As String, Optional ByVal showMessage As Boolean = False) As Boolean
            ' One string may hold several addresses; showMessage decides whether 007 tells the
            ' user about a bad one.
            Return AppCommon.ValidateEmailAddresses(addresses, showMessage)
        End Function

        ''' <summary>"" when the farm can be read, else the message to show (007 AppCommon).</summary>
        Public Function CheckPermissionforUser() As String
            Return AppCommon.CheckContentServicePermission()
        End Function
        ''' <summary>Whether the IIS log folders are configured (007 AppCommon).</summary>
        Public Function IsAnalyticsDirConfigured() As Boolean
            Return AppCommon.CheckIisLogUsageSettings()
        End Function

        ''' <summary>The date the site collector's change log starts (008), shown by the site window.</summary>
        Public ReadOnly Property FirstLogDate() As Object
            Get
                ' Typed Object, so callers get whatever 008 holds, without conversion.
                Return ListReports.ReportSettings.ReportGlobals.FirstLogDate
            End Get
        End Property
        ''' <summary>
        ''' True when the report just collected met permission errors: each collector empties
        ''' UserPermErrorTable first and writes a row for each error, which the error report shows.
        ''' </summary>
        Public ReadOnly Property ReportWithDateRange() As Boolean
            Get
                ' DatabasePath holds the bare database name, so OpenConnection opens it by name
                ' through OpenConnection2. The caller name is passed on to 007.
                Dim connection As System.Data.SqlClient.SqlConnection = DatabaseHelper.OpenConnection(GetConnectionInfo().DatabasePath, False, "", "ReportWithDateRange")
                ' A Nothing connection from OpenConnection makes the property False.
                If connection Is Nothing Then Return False
                Try
                    ' True when UserPermErrorTable holds at least one row.
                    Return DatabaseHelper.GetDataTable("Select * from UserPermErrorTable", connection, "ReportWithDateRange").Rows.Count > 0
                Finally
                    ' Finally closes the connection after both the return and a failed query; an
                    ' exception from the query still reaches the caller.
                    connection.Close()
                End Try
            End Get
        End Property

#Region "The report windows' day or date-range choice (ReportDaysDateRangeDialog)"
        Public rddok As Boolean
        ''' <summary>
        ''' Module-wide default of 7 days, shared by every window that reads it.
        ''' </summary>
        Public reportdays As Integer = 7
        ''' <summary>Days (True) or a date range: the collectors of 008 read the choice and the range.</summary>
        Public Property useDays() As Boolean
            Get
                Return ListReports.ReportSettings.ReportGlobals.UseDaysBack
            End Get
            Set(ByVal value As Boolean)
                ListReports.ReportSettings.ReportGlobals.UseDaysBack = value
            End Set
        End Property
        ''' <summary>
        ''' Start of the date range the collectors use when useDays is False.
        ''' </summary>
        Public Property reportStartDate() As Date
            Get
                Return ListReports.ReportSettings.ReportGlobals.StartDate
            End Get
            Set(ByVal value As Date)
                ListReports.ReportSettings.ReportGlobals.StartDate = value
            End Set
        End Property
        ''' <summary>
        ''' End of the date range, kept in the same globals as the start.
        ''' </summary>
        Public Property reportEndDate() As Date
            Get
                Return ListReports.ReportSettings.ReportGlobals.EndDate
            End Get
            Set(ByVal value As Date)
                ListReports.ReportSettings.ReportGlobals.EndDate = value
            End Set
        End Property
#End Region

#Region "The screens' shared state, and the profile, directory and mail helpers they call"
        ''' <summary>
        ''' These untyped module fields are shared by all screens for the life of the process; each
        ''' holds Nothing until a screen assigns it, and reads are late-bound.
        ''' </summary>
        Public ABORT_OPERATION As Object
        Public ArkyURL As Object
        ''' <summary>
        ''' Stores the login's profile for the account that runs the task: for the current user in
        ''' the profile catalog, for another account through the profile tool started as that
        ''' account (007 AppCommon). True when the profile is stored.
        ''' </summary>
        Public Function CreateUserProfile(ByVal domain As String, ByVal userName As String, ByVal password As String, ByVal login As String, ByVal loginPassword As String) As Boolean
            ' Domain and user are compared case-insensitively, and an empty domain counts as the
            ' current one. In VB, a domain of Nothing also equals "", so it matches the current
            ' domain too.
            If (domain = "" OrElse domain.ToLower() = Environment.UserDomainName.ToLower()) AndAlso userName.ToLower() = Environment.UserName.ToLower() Then
                ' Updates the stored profile when the login is already known, otherwise adds it,
                ' so a repeated call never stores it twice.
                If ProfileCatalog.ProfileExists(login) Then
                    ProfileCatalog.UpdateProfile(login, loginPassword)
                Else
                    ProfileCatalog.AddProfile(login, loginPassword)
                End If
                ' Returns True once the add or update has run, for the current account.
                Return True
            End If
            ' For any other account, the result is whatever the profile tool run by 007 reports.
            Return AppCommon.RunProfileManagerProcess(domain, userName, password, login, loginPassword)
        End Function
        Public DataAvailableSince As Object
        Public EmailByName As Object
        Public EmailSendStatus As Object
        ''' <summary>Resolves the ";"-separated names against the directory (007 AppCommon).</summary>
        Public Function ExtractRTLUserListFromTextBox(ByVal names As String, Optional ByVal showFrame As Boolean = True) As String
            ' showFrame is passed on to 007 unchanged.
            Return AppCommon.RetrieveActiveDirectoryUsers2(names, showFrame)
        End Function
        Public FlagCustomized As Object
        Public HasReportCustomizeTable As Object
        Public HeadingName As Object
        Public IsEditField As Object
        Public IsLastDateCheckBox As Object
        Public IsPaging As Object
        Public IsReportCustomized As Object
        Public IsSelectAllListsReportsForAdmin As Object
        Public IsTaskManagerContext As Object
        Public ReportCategory As Object
        Public ReportName As Object
        Public ReportScope As Object
        Public ReportTitle As Object
        Public ReportUrl As Object
        Public ScopeName As Object
        Public ScopeOfReport As Object
        Public ScopeTextFromPlanner As Object
        Public ScopeUrl As Object
        Public SelectAll As Object
        Public SelectedItemName As Object
        Public SelectedScopeItem As Object
        ''' <summary>Sends the mail through the SMTP server (007 AppCommon); True when the server took it.</summary>
        Public Function SendMail(ByVal fromAddress As String, ByVal toAddresses As String, ByVal subject As String, ByVal body As String, ByVal ccAddress As String, ByVal smtpServerName As String, ByVal attachFileName As String, Optional ByVal zipFileName As String = "", Optional ByRef errorList As String = "") As Boolean
            ' On failure, errorList receives the error text from 007 through ByRef.
            Return AppCommon.SendEmail2(fromAddress, toAddresses, subject, body, ccAddress, smtpServerName, attachFileName, zipFileName, errorList)
        End Function
        Public ToStopConfigTable As Object
        Public URLTextFromPlanner As Object
        Public __n04e7996b538f9a1922ed7a8b As Object
        Public __n10c63c5851a26f5fdee69a81 As Object
        Public __n15855cf8f6847e122f40851d As Object
        Public __n3b4cc936d5da94ce3ace40f4 As Object
        Public __n44e50735949f44cf15161f1c As Object
        Public __n477c75a77b13cf3b8bc64025 As Object
        Public __n6ee27b8d1ee22b2a535cba41 As Object
        Public __n830abd40ae752966edb65979 As Object
        Public bWindowChildInstances As Object
        Public dateIntervalValue As Object
        Public deploymentDate As Object
        Public gstrDisplayName As Object
        Public gstrReportListName As Object
        Public SiteRangeStartDate As Object
        Public sDaysChange As Object
        Public strQueryName As Object
        Public strReportCategory As Object
        Public strScope As Object
        Public strSiteURL As Object
#End Region
    End Module

    ''' <summary>SQL helpers of the application database (007 DatabaseUtilities).</summary>
    Partial Public Class DatabaseHelper
        Public Shared Function DatabaseExists(ByVal name As String, Optional ByVal adminTask As Boolean = False, Optional ByVal processId As String = "") As Boolean
            Return DatabaseUtilities.DoesDatabaseExist(name, adminTask, processId)
        End Function
        Public Shared Function OpenConnection(ByVal name As String, Optional ByVal adminTask As Boolean = False, Optional ByVal processId As String = "", Optional ByVal caller As String = "") As System.Data.SqlClient.SqlConnection
            ' A name containing "=" is taken as a full connection string, such as
            ' GetConnectionInfo().ConnectionString, and opened directly. In that case
            ' SqlConnection.Open throws on failure instead of returning Nothing. A bare database
            ' name goes to OpenConnection2.
            If name.Contains("=") Then Return OpenConnectionString(name)
            Return DatabaseUtilities.OpenConnection2(name, adminTask, processId, caller)
        End Function
        Public Shared Function ExecuteCommand(ByVal sql As String, ByRef connection As System.Data.SqlClient.SqlConnection, Optional ByVal caller As String = "") As Boolean
            ' The connection is ByRef and passed on, so 007 may replace it.
            Return DatabaseUtilities.ExecuteQuery2(sql, connection, caller)
        End Function
        Public Shared Function TableExists(ByRef connection As System.Data.SqlClient.SqlConnection, ByVal tableName As String, Optional ByVal caller As String = "") As Boolean
            ' The connection is ByRef and passed on to 007 as is.
            Return DatabaseUtilities.TableExists(connection, tableName, caller)
        End Function
        ''' <summary>The change log's last expiry run and the earliest change it keeps (007 DatabaseUtilities).</summary>
        Public Shared Sub GetChangeLogLimitationDate(ByVal url As String, ByRef lastRun As Date, ByRef neverRun As Boolean, Optional ByVal useExpirationTime As Boolean = False, Optional ByRef expirationTime As Date = Nothing)
            ' The results come back through lastRun, neverRun and expirationTime, all ByRef.
            DatabaseUtilities.GetLastRunTimeOfChangeLogJob2(url, lastRun, neverRun, useExpirationTime, expirationTime)
        End Sub
        ''' <summary>Removes one run of a task: its history folder and its database (007 DatabaseUtilities.Zap).</summary>
        Public Function RemoveTaskFromHistoryByID(ByVal startTime As Object, ByVal endTime As Object, ByVal taskName As Object, ByVal flag As Boolean) As Boolean
            ' An instance member, unlike the Shared helpers around it, so callers need a
            ' DatabaseHelper instance. The run is named by its start time and task name, both
            ' converted with CStr, with an empty string as the second argument.
            Return New DatabaseUtilities().Zap(CStr(startTime), "", CStr(taskName))
        End Function
        Public Function DateChecker(ByVal startTime As Object, ByVal endTime As Object, ByVal taskName As Object, ByVal flag As Boolean) As Boolean
            ' Passes its arguments straight to RemoveTaskFromHistoryByID.
            Return RemoveTaskFromHistoryByID(startTime, endTime, taskName, flag)
        End Function
        ''' <summary>
        ''' Shared, so one value is seen by every user of DatabaseHelper.
        ''' </summary>
        Public Shared SelectedPageName As Object
    End Class

    ''' <summary>Schemas of the application database and of the settings files (007 ReportTableManager, 009 AppCore.ReportCatalog).</summary>
    Partial Public Class DataTableSchemas
        ''' <summary>Creates the application database when missing, with the tables all reports share.</summary>
        Public Sub EnsureDatabaseSchema(ByVal databaseName As String, Optional ByVal useWindowsAuth As Boolean = False, Optional ByVal sqlPassword As String = "")
            ' An instance method of ReportTableManager, so a new manager is made for each call.
            Dim tableManager As New ReportTableManager
            tableManager.CreateDatabaseAndCommonTables(databaseName, useWindowsAuth, sqlPassword)
        End Sub
        Public Shared Function DropTable(ByRef connection As System.Data.SqlClient.SqlConnection, ByVal tableName As String) As Boolean
            ' The result is the Boolean that 007 returns for the drop.
            Return ReportTableManager.DropRequestedTable2(connection, tableName)
        End Function
        ''' <summary>The population table of one quick report.</summary>
        Public Shared Function GetPopulationTableName(ByVal category As String, ByVal reportName As String) As String
            ' Same name as Filters, which asks ReportTableManager for the report's table.
            Return Filters(category, reportName)
        End Function
        ''' <summary>Drops the quick reports' population tables left in the database.</summary>
        Public Shared Sub DropTemporaryTables(ByRef connection As System.Data.SqlClient.SqlConnection)
            ' The prefix followed by the SQL wildcard % targets every table whose name begins with
            ' the prefix; the label is the caller name passed on to 007.
            DatabaseUtilities.DeleteSqlTablesByPattern(connection, PopulationTablePrefix & "%", "DropTemporaryTables()")
        End Sub
        ''' <summary>
        ''' The constant's position after its use makes no difference in VB.
        ''' </summary>
        Private Const PopulationTablePrefix As String = "TempPopulation_"
        Public Shared Sub CreateDataTableSchema(ByVal table As DataTable)
            ' 009 adds the export-settings columns to the table it is given; the caller owns the
            ' table.
            AppCore.ReportCatalog.GetReportExportSettingsStructure(table)
        End Sub
        Public Shared Sub GetTaskHistoryStructure(ByVal table As DataTable)
            ' Fills the same task-history column set that GetLogColumns and
            ' CreateTaskHistorySchema pass on to.
            AppCore.ReportCatalog.GetTaskHistoryTableStructure(table)
        End Sub
        Public Shared Sub CreateTaskPropertiesSchema(ByVal table As DataTable)
            ' 009 adds the task-properties columns to the table it is given.
            AppCore.ReportCatalog.GetTaskPropertiesTableStructure(table)
        End Sub
        Public Shared Sub ClearTable(ByVal table As DataTable)
            ' Removes the rows but keeps the columns, so the schema set by the helpers above
            ' survives.
            table.Clear()
        End Sub
        Public Shared Sub __n1ab95aef8c9569b8b7229327(ByVal table As DataTable)
            ' Adds a String column named "Url". A second call on the same table throws
            ' DuplicateNameException, since the name is already taken.
            table.Columns.Add("Url")
        End Sub
        Public Shared Sub AddUrlListColumns(ByVal table As DataTable)
            ' The same single "Url" column, so the duplicate-name rule above applies.
            __n1ab95aef8c9569b8b7229327(table)
        End Sub
        Public Shared Sub AddSchema(ByVal table As DataTable)
            ' Same columns as CreateDataTableSchema.
            CreateDataTableSchema(table)
        End Sub
    End Class

    Partial Public Class GroupByOptionsProvider
        Public Shared Function __n110de6848b66dd97d07ffea5(ByVal reportName As String) As Boolean
            ' Same answer as IsDataSinceReport.
            Return IsDataSinceReport(reportName)
        End Function
    End Class

    ''' <summary>Stored logon profiles (the credential store of 005 WindowsManagement).</summary>
    Public Class ProfileCatalog
        Public Shared Function ProfileExists(ByVal userName As String) As Boolean
            ' A profile counts as existing when the credential store can load credentials under
            ' that name.
            Return Pelvera.Office.Application.WindowsManagement.CredentialStore.LoadCredentials(userName)
        End Function
        Public Shared Function ProfileNames() As String()
            ' Every profile name in the credential store; the two functions below return the same
            ' list.
            Return Pelvera.Office.Application.WindowsManagement.CredentialStore.AllProfiles()
        End Function
        Public Shared Function GetAvailableProfiles() As String()
            Return ProfileNames()
        End Function
        Public Shared Function FindUsers() As String()
            Return ProfileNames()
        End Function
        Public Shared Sub AddProfile(ByVal userName As String, ByVal password As String)
            ' Writes go through WindowsProfileStore, while ProfileExists and ProfileNames read
            ' through CredentialStore.
            Pelvera.Office.Application.WindowsManagement.WindowsProfileStore.AddCredential(userName, password)
        End Sub
        Public Shared Sub UpdateProfile(ByVal userName As String, ByVal password As String)
            ' Replaces the stored password of an existing profile; CreateUserProfile calls this
            ' only after ProfileExists is True.
            Pelvera.Office.Application.WindowsManagement.WindowsProfileStore.UpdateCredential(userName, password)
        End Sub
        Public Shared Function InvokeRuntimeVerification(ByVal userName As String) As Boolean
            ' The same check as ProfileExists.
            Return ProfileExists(userName)
        End Function
    End Class
    ''' <summary>Application Database Truncation Settings (007 DatabaseTruncationDialog).</summary>
    Public Class TruncationSettingsDialog
        Inherits DatabaseTruncationDialog
        Public Sub SetPurgeDays(ByVal days As Integer)
            ' SelectedDays belongs to the base dialog, so the value set here is what the dialog
            ' shows and returns.
            SelectedDays = days
        End Sub
        Public Function GetPurgeDays() As Integer
            Return SelectedDays
        End Function
        Public Sub SetTruncateOnActivatedOnly(ByVal value As Boolean)
            ' Maps to the base dialog's DisableTruncationEnabled flag, read back unchanged by
            ' GetTruncateOnActivatedOnly.
            DisableTruncationEnabled = value
        End Sub
        Public Function GetTruncateOnActivatedOnly() As Boolean
            Return DisableTruncationEnabled
        End Function
    End Class

    ''' <summary>Adds a stored logon profile (007 AddProfileDialog).</summary>
    Public Class AddProfileDialog
        Inherits Global.AdminReport.AddProfileDialog
    End Class
End Namespace
