' Holds the shared state and helpers for a SharePoint reporting desktop tool. Module-level fields
' carry product and license details, resolved folder paths and user choices, and forms and report
' code read and write them directly. _errorLog stays Nothing until InitializeErrorLog runs, and
' that method reads _productInfo and AppDataPath. So the paths (LoadAppDataFolderPaths) and
' product details (InitializeAppInfo) have to be set up before it, and methods that log through
' _errorLog need it first. Server, mail, directory and truncation settings share one single-row
' XML file under AppDataPath, while their passwords go to the Windows profile store. The other
' helpers query Active Directory, check names and addresses, build zip packages and send mail.
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Packaging
Imports System.Net
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Text
Imports System.DirectoryServices
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.Win32
Imports Pelvera.ARKSP.ProductConfiguration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

Namespace AdminReport
    ''' <summary>
    ''' A VB module's members are shared, so each field below is one process-wide value. When a form
    ''' changes AppDataPath or IsSchedulerRunning, every later caller in the process sees the new
    ''' value, and nothing here guards against concurrent access.
    ''' </summary>
    Public Module AppCommon

        Public Const ProductFullTitle As String = "Admin Report Kit for SharePoint 2007"
        Public Const ProductTitleWithAcronym As String = "Admin Report Kit for SharePoint 2007 (ARKSP)"
        Public Const ProductAcronym As String = "ARKSP"
        ''' <summary>
        ''' ProductId is passed to the license component as the product code, and it is also the
        ''' last folder name of the data path. GetAppDataPath and OnAppDataFolderChange compare
        ''' folder names against it while ignoring case, so changing it moves where the settings and
        ''' data are looked for.
        ''' </summary>
        Public Const ProductId As String = "ARKSP2007"

        Public Const VersionTag As String = "v4.1"
        ''' <summary>
        ''' VersionNumber is the version the report mailer receives. SetDefaultProductInfo writes
        ''' its own version literal and does not read this constant, so the two have to be kept
        ''' equal by hand.
        ''' </summary>
        Public Const VersionNumber As String = "4.1"

        Public Const CopyrightNotice As String = "Copyright © 2004-2012 Pelvera Corporation. All rights reserved."
        Public Const ContactText As String = "Email: support@pelvera.example  Web: www.pelvera.example"

#Region "Licensing Code"

        ''' <summary>
        ''' ProductDetails is a structure, so the ProductInfo property returns a copy. VB does not
        ''' allow assigning a field through that property, which means only code in this module,
        ''' writing _productInfo directly, can change the product and license details.
        ''' </summary>
        Private _productInfo As ProductDetails
        Public ReadOnly Property ProductInfo() As ProductDetails
            Get
                Return _productInfo
            End Get
        End Property

#End Region

        Public IsOfflineMode As Boolean = False

        Public SelectedServerName As String
        Public SelectedDomainName As String
        Public LastExportPath As String
        Public LastReportTitle As String

        Private Const LogSource As String = "Common"
        ''' <summary>
        ''' This initializer runs once, when the module is first used. The fixed prefix is followed
        ''' by the machine name, so a computer named SRV01 gets a data folder name ending in -SRV01,
        ''' and each machine sharing a location keeps its own folder.
        ''' </summary>
        Public DataFolderName As String = "ARKSPData-" + System.Environment.MachineName
        Public Const NumberOfRowsLabel As String = "Number of rows: "

        Public RootTreeNode As System.Windows.Forms.TreeNode = Nothing
        ''' <summary>
        ''' _errorLog is assigned only by InitializeErrorLog. CheckContentServicePermission,
        ''' LoadEmailSettings, the settings read/write methods, RunProfileManagerProcess and
        ''' OnAppDataFolderChange write through this field, so calling any of them earlier fails
        ''' when they try to log.
        ''' </summary>
        Private _errorLog As IErrorLogWriter
        Public IsAdministrator As Boolean = False
        Public IsSchedulerRunning As Boolean = False
        Public IsUpdateEnabled As Boolean = True
        Public IsSharePointAvailable As Boolean = False
        ''' <summary>
        ''' This module never reads DefaultTruncationDays. The settings read and write methods use 2
        ''' days as their own default when the file has no value.
        ''' </summary>
        Public DefaultTruncationDays As Integer = 7

        Public LastTruncationDate As Date
        Public EvaluationStartDate As Date
        Public DataAvailableSince As Date

        Public LastEmailAddress As String = ""
        ''' <summary>
        ''' _zipRootPath is shared by ZipFilesAndFolders2 and AddFilesAndFolder. It is set to each
        ''' source folder, or to a source file's parent folder, right before that source is added,
        ''' and its length plus one separator is cut off the front of each full path to form the
        ''' entry name. Since it is one process-wide value, only one zip can be built at a time.
        ''' </summary>
        Private _zipRootPath As String

        Public HasSkippedUsers As Boolean = False
        Public SettingsCache As New Dictionary(Of String, String)
        Public AppDataPath As String = ""
        ''' <summary>
        ''' These two initializers run once. LoadAppDataFolderPaths recomputes the same two paths,
        ''' and GetAppDataPath checks whether ConfigurationFilePath exists to decide where
        ''' AppDataPath points.
        ''' </summary>
        Public CommonAppDataDirectory As String = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera\ARKSP2007")
        Public ConfigurationFilePath As String = System.IO.Path.Combine(CommonAppDataDirectory, "ARKSP2007Configuration.xml")
        Public EvaluationFilePath As String = ""
        ''' <summary>
        ''' This initializer runs while AppDataPath is still empty, so Path.Combine yields just the
        ''' bare folder name. It is not refreshed when AppDataPath changes, and the methods in this
        ''' module build the settings path from AppDataPath themselves.
        ''' </summary>
        Public ServerSettingsFolder As String = System.IO.Path.Combine(AppDataPath, "ARKSPSettings")
        Public LastReportName As String = ""
        Public DocumentLimit As Integer = 0
        Public IsSharePointVerified As Boolean = False

        'installed architecture x86 or x64
        Public Architecture As ProcessorArchitecture = ProcessorArchitecture.X86

        ''' <summary>
        ''' _appPaths is filled by InitializeAppInfo and exposed read-only through AppPaths. Its
        ''' folders come from the current directory at that moment, not from AppDataPath.
        ''' </summary>
        Private _appPaths As AppPathInfo
        ''' <summary>
        ''' SendEmail2 overwrites LastEmailError on every call. It is empty after a send that raised
        ''' no SMTP exception, and also when no SMTP server was given.
        ''' </summary>
        Public LastEmailError As String = ""
        Public IsErrorLogEnabled As Boolean = True

        ''' <summary>
        ''' These delegates are kept in fields and handed to EvaluationManager.ShowAboutDialog, so
        ''' the component is given handlers that point at OnAppDataFolderChange and
        ''' OnLicenseActivated in this module.
        ''' </summary>
        Private _appDataFolderChangeHandler As EvaluationManager.AppDataFolderChangeHandler = AddressOf OnAppDataFolderChange
        Private _licenseActivatedHandler As EvaluationManager.LicenseActivatedHandler = AddressOf OnLicenseActivated
        ''' <summary>
        ''' _previousAppDataPath is set to the old folder only when the user agrees to copy or move
        ''' data. This module never reads it.
        ''' </summary>
        Private _previousAppDataPath As String = String.Empty

        'to get common application folder
        <DllImport("shell32.dll", EntryPoint:="SHGetFolderPath")>
        Private Function SHGetFolderPath(ByVal hwndOwner As IntPtr, ByVal nFolder As Integer, _
            ByVal hToken As IntPtr, ByVal dwFlags As Integer, _
            ByVal lpszPath As StringBuilder) As Integer
        End Function

        Public ReadOnly Property AppPaths() As AppPathInfo
            Get
                Return _appPaths
            End Get
        End Property

        ''' <summary>
        ''' ProductDetails is a flat record of product and license facts. SetProductInfoFromFile or
        ''' SetDefaultProductInfo fill the product part, and CheckEvaluationLicense later fills the
        ''' license fields and MaxRecords.
        ''' </summary>
        Public Structure ProductDetails
            Public ProductName As String
            Public ProductVersion As String
            Public ProductFullName As String
            Public ProductTitle As String
            Public ProductCode As String
            Public Edition As String
            Public Copyright As String
            Public ContactInfo As String
            Public EvaluationMessage As String
            Public CurrentLicenseStatus As LicenseStatus
            ''' <summary>
            ''' After CheckEvaluationLicense, LicenseCode holds a LicenseStatus number as text, for
            ''' example "1" for TrialByDays or "5" for Licensed. In client mode, a later check reads
            ''' it back when the component reports 0.
            ''' </summary>
            Public LicenseCode As String
            Public LicenseHolder As String
            Public LicenseId As String
            Public LicenseType As String
            Public IsEvaluation As Boolean
            ''' <summary>
            ''' MaxRecords is 100 from either product setter, and CheckEvaluationLicense replaces it
            ''' with the limit the license component returns.
            ''' </summary>
            Public MaxRecords As Integer
            Public RemainingDocuments As Integer
            Public RemainingDays As Integer
            Public IsEvaluationVersion As Boolean
            Public IsRegistered As Boolean

            Public ReadOnly Property DisplayName() As String
                Get
                    ' DisplayName joins the two parts with no separator, so a full name "Report
                    ' Kit" and version "4.1" give "Report Kit4.1". Any space has to come from the
                    ' stored values.
                    Return ProductFullName + ProductVersion
                End Get
            End Property
        End Structure

        ''' <summary>
        ''' CheckEvaluationLicense casts the component's integer status straight to this enum, and
        ''' OnLicenseActivated casts the component's change state the same way. The numbers
        ''' therefore have to stay as they are, or each status would be read as a different case.
        ''' </summary>
        Public Enum LicenseStatus As Integer
            NotChecked = 0
            TrialByDays = 1
            Expired = 2
            TrialByDocuments = 3
            DocumentLimitReached = 4
            Licensed = 5
        End Enum

        ''' <summary>
        ''' X64 is 0, so a zero-initialized value means x64. The Architecture field avoids that by
        ''' starting at X86 explicitly.
        ''' </summary>
        Public Enum ProcessorArchitecture As Integer
            X64 = 0
            X86 = 1
        End Enum

        ''' <summary>
        ''' AppPathInfo holds the folder layout built by InitializeAppInfo. The log and temporary
        ''' paths are plain string concatenations on the current directory, with no checks that the
        ''' folders exist.
        ''' </summary>
        Public Structure AppPathInfo
            Public CurrentDirectory As String
            Public LogDirectory As String
            Public ErrorLogFilePath As String
            Public TempDirectory As String
            Public DataFolder As String
            Public Configuration As ReportWriter
        End Structure

        Public Enum StatusCode As Integer
            Unspecified = 0
            Ready = 1
            Pending = 2
            Failed = 3
            Completed = 4
        End Enum

        ''' <summary>
        ''' Cancelled is 0. That is also what SendReportEmail and SendReportEmailWithTemplate return
        ''' when nothing is assigned to them, for example when the datasource is Nothing.
        ''' </summary>
        Public Enum MailResult As Integer
            Sent = 1
            Cancelled = 0
            [Error] = -1
            Scheduled = 2
            Saved = 3
        End Enum

#Region "Log file creation"
        ''' <summary>
        ''' The paths follow Environment.CurrentDirectory at the moment of the call.
        ''' OnAppDataFolderChange later changes the current directory but does not call this again,
        ''' so LogDirectory and ErrorLogFilePath keep their first values.
        ''' </summary>
        Public Sub InitializeAppInfo()
            _appPaths.CurrentDirectory = System.Environment.CurrentDirectory
            ' For example, a current directory of C:\App gives a log folder of C:\App\Log and an
            ' error log file inside it. Plain concatenation means a current directory ending in a
            ' backslash, such as a drive root, produces a doubled separator.
            _appPaths.LogDirectory = _appPaths.CurrentDirectory + "\Log"
            _appPaths.ErrorLogFilePath = _appPaths.LogDirectory + "\ARKSPErrorLog.txt"
            _appPaths.DataFolder = DataFolderName

            'Product Info
            Dim info As FileVersionInfo = Nothing
            ' A failed version lookup is treated like a missing one. Either way, one of the two
            ' product setters runs, so the product details are always filled after this call.
            Try
                info = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
            Catch ex As Exception
                info = Nothing
            End Try

            If Not info Is Nothing Then
                SetProductInfoFromFile(info)
            Else
                SetDefaultProductInfo()
            End If
        End Sub

        ''' <summary>
        ''' The parameter e is not read. On Error GoTo sends any failure in the steps below to the
        ''' ErrH label, which returns False. By then _errorLog may already be assigned but only
        ''' partly configured, so a False result does not mean the field is still Nothing.
        ''' </summary>
        Public Function InitializeErrorLog(ByVal e As Object) As Boolean
            On Error GoTo ErrH
            Dim headers As New ArrayList
            _errorLog = ErrorLog.CreateErrorLogWriter(LogFileType.LogFile)
            _errorLog.ProductName = _productInfo.ProductName
            _errorLog.ProductLongName = _productInfo.ProductFullName
            _errorLog.ProductVersion = _productInfo.ProductVersion
            _errorLog.GatewaySignalName = "ARKSP2007 Product Log Gateway"
            _errorLog.EnableSignaling = True
            ' The function's return value is set to True before the headers are built, so the
            ' plain Return below yields True only when every step after this one also succeeded.
            InitializeErrorLog = True

            ' GetSharePointVersion catches its own errors. When the registry key is missing it
            ' returns the exception message, and that text becomes this header's value in the log.
            headers.Add(New LogHeader("Version of SharePoint service", GetSharePointVersion()))
            headers.Add(New LogHeader("Product Edition", ProductInfo.Edition))

            _errorLog.LogHeaders = headers
            ' The log folder sits under AppDataPath. If LoadAppDataFolderPaths has not run yet,
            ' AppDataPath is empty and the path becomes \Log on the current drive.
            _errorLog.ErrorLogPath = AppDataPath + "\Log"
            _errorLog.WriteToLog("App start", "", "")

            Return InitializeErrorLog
ErrH:
            Return False

        End Function
#End Region

        Public Sub SetProductInfoFromFile(ByVal info As FileVersionInfo)

            Dim verNo As String = ""

            _productInfo.ProductName = info.ProductName

            If info.ProductMajorPart <> 0 Then
                verNo = CStr(info.ProductMajorPart)
            End If
            verNo = verNo + "." + CStr(info.ProductMinorPart)

            If info.ProductBuildPart <> 0 Then
                verNo = verNo + "." + CStr(info.ProductBuildPart)
            End If

            If info.ProductPrivatePart <> 0 Then
                verNo = verNo + "." + CStr(info.ProductPrivatePart)
            End If

            _productInfo.ProductVersion = verNo

            _productInfo.ProductTitle = info.ProductName
            ' ProductFullName comes from the application settings, not from the file. ProductName
            ' and ProductTitle both take the file's product name, and CheckEvaluationLicense later
            ' passes the full name to the license component.
            _productInfo.ProductFullName = My.Settings.FullName
            _productInfo.ProductCode = ProductId

            'Product Edition code
            If Architecture = ProcessorArchitecture.X64 Then
                _productInfo.Edition = "x64 edition"
            ElseIf Architecture = ProcessorArchitecture.X86 Then
                _productInfo.Edition = "x86 edition"
            End If
            _productInfo.Copyright = info.LegalCopyright

            _productInfo.ContactInfo = My.Settings.Contact
            _productInfo.MaxRecords = 100

        End Sub

        Public Function CheckEvaluationLicense(Optional ByVal clientMode As Boolean = False) As Boolean

            Dim flag As Integer
            Dim retval As Boolean = True
            Dim evaluation As EvaluationManager
            Try

                ' IsEvaluation is reset first, and only the TrialByDays branch below sets it back
                ' to True. Every other status, including an unknown number, leaves it False.
                _productInfo.IsEvaluation = False

                evaluation = New EvaluationManager()

                If Not evaluation Is Nothing Then
                    evaluation.InitializeEvaluation(_productInfo.ProductFullName)
                    evaluation.SetProductCode(_productInfo.ProductCode)
                    evaluation.SetProductVersion(_productInfo.ProductVersion)
                    evaluation.SetEvaluationFolderPath(CommonAppDataDirectory)
                    evaluation.SetVendorCopyright(_productInfo.Copyright)
                    evaluation.SetProductDisplayName(_productInfo.DisplayName, False)

                    ' clientMode chooses between the component's client-mode status query and the
                    ' full query with product code and version. Both results are converted to an
                    ' integer that is later read as a LicenseStatus.
                    If clientMode Then
                        flag = CInt(evaluation.GetAppLicenseStatusInClientMode())
                    Else
                        flag = CInt(evaluation.GetAppLicenseStatus(_productInfo.ProductCode, _productInfo.ProductVersion, 1S))
                    End If

                    _productInfo.IsEvaluationVersion = evaluation.IsEvaluationVersion()
                    ' In client mode, a status of 0 falls back to the LicenseCode already stored,
                    ' so an earlier check's "5" is reused. And evaluates both sides here. A
                    ' Nothing code converts to 0, and a non-numeric code throws and ends in the
                    ' warning box.
                    If clientMode And flag = 0 Then
                        flag = CInt(Convert.ToUInt32(ProductInfo.LicenseCode))
                    End If
                    ' LicenseCode is reassigned from flag a few statements below, so the message
                    ' is what this branch leaves behind. The TrialByDays case may write the same
                    ' message again.
                    If _productInfo.IsEvaluationVersion Then
                        _productInfo.LicenseCode = "0"
                        _productInfo.EvaluationMessage = "This is a " & evaluation.GetEvaluationDays() & "-day evaluation version of " & ProductInfo.ProductFullName & "."
                    End If
                    _productInfo.LicenseHolder = evaluation.GetLicenseHolder()
                    _productInfo.LicenseId = evaluation.GetLicenseId()
                    _productInfo.LicenseType = evaluation.GetLicenseType()

                    ' Every status gets its numeric text here. Statuses without a case below, such
                    ' as NotChecked (0), keep exactly this value.
                    _productInfo.LicenseCode = CStr(flag)

                    ' Each case writes the same text that CStr(flag) already produced. What
                    ' differs is which counters are refreshed: Expired and DocumentLimitReached
                    ' leave RemainingDocuments and RemainingDays as they were before the call.
                    Select Case CType(flag, LicenseStatus)

                        Case LicenseStatus.TrialByDays
                            _productInfo.LicenseCode = "1"
                            _productInfo.IsEvaluation = True
                            _productInfo.RemainingDocuments = evaluation.GetRemainingDocuments()
                            _productInfo.RemainingDays = evaluation.GetEvaluationDays()
                            _productInfo.EvaluationMessage = "This is a " & evaluation.GetEvaluationDays() & "-day evaluation version of " & ProductInfo.ProductFullName & "."

                        Case LicenseStatus.Expired
                            _productInfo.LicenseCode = "2"

                        Case LicenseStatus.TrialByDocuments
                            _productInfo.LicenseCode = "3"
                            _productInfo.RemainingDocuments = evaluation.GetRemainingDocuments()
                            _productInfo.RemainingDays = evaluation.GetEvaluationDays()

                        Case LicenseStatus.DocumentLimitReached
                            _productInfo.LicenseCode = "4"

                        Case LicenseStatus.Licensed
                            _productInfo.LicenseCode = "5"
                            _productInfo.RemainingDocuments = evaluation.GetRemainingDocuments()
                            _productInfo.RemainingDays = evaluation.GetEvaluationDays()

                    End Select
                    ' MaxRecords is replaced whatever the status, so an expired license also gets
                    ' the component's record limit.
                    _productInfo.MaxRecords = Convert.ToInt32(evaluation.GetMaxRecords())
                    evaluation = Nothing

                Else
                    MsgBox("Return false eval obj", MsgBoxStyle.OkOnly)
                    retval = False
                End If

            Catch ex As Exception
                ' After the warning box, GoTo leaves the Try block for ErrH, so the normal Return
                ' of retval is skipped and the caller gets False.
                MessageBox.Show(ex.Message, "ARKSP Evaluation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                GoTo ErrH

            End Try

            Return retval
ErrH:
            Return False

        End Function

        'If the license component is not available the product's properties are set by default
        Public Sub SetDefaultProductInfo()

            'Product Info
            _productInfo.ProductName = "ARKSP"
            _productInfo.ProductVersion = "4.1"

            _productInfo.ProductTitle = "ARKSP"
            _productInfo.ProductFullName = "Admin Report Kit for SharePoint 2007"
            _productInfo.ProductCode = ProductId

            'Product Edition code
            If Architecture = ProcessorArchitecture.X64 Then
                _productInfo.Edition = "x64 edition"
            ElseIf Architecture = ProcessorArchitecture.X86 Then
                _productInfo.Edition = "x86 edition"
            End If

            _productInfo.Copyright = CopyrightNotice

            _productInfo.ContactInfo = ContactText
            _productInfo.MaxRecords = 100

        End Sub

        'to find minimum permission regarding content service; returns blank if the content service can be accessed
        Public Function CheckContentServicePermission() As String
            ' On Error Resume Next lets each SharePoint call fail without throwing, and Err.Number
            ' is checked after each step to tell which stage failed. The result starts as the full
            ' denial text and is cleared to "" only when the content service, its web application
            ' count and the central administration root web all load.
            On Error Resume Next

            Dim contentservice As SPWebService
            Dim WebApp As SPWeb = Nothing
            Dim AdminSite As SPSite = Nothing

            CheckContentServicePermission = "Unable to load web applications in the server." & vbCrLf & vbCrLf _
            & "Ensure currently logged on user account is an Application Pool user account" & vbCrLf & _
                "or a member of Administrators group in SharePoint Server and Database Server."

            Err.Clear()
            ' Err.Clear before each probe means a nonzero Err.Number afterwards belongs to that
            ' probe alone, not to an earlier step.
            contentservice = SPWebService.ContentService


            If Err.Number = 0 Then
                If Not contentservice Is Nothing Then
                    Err.Clear()
                    If Not contentservice.WebApplications Is Nothing Then
                        ' Reading Count serves as the probe; the value stored in i is never used.
                        ' Any error while enumerating shows up in Err.Number on the next line.
                        Dim i As Integer = contentservice.WebApplications.Count
                        If Err.Number = 0 Then
                            Err.Clear()
                            ' This opens the central administration site at its default-zone URL.
                            ' The OpenWeb that follows runs only when constructing the site raised
                            ' no error.
                            AdminSite = New SPSite(SPAdministrationWebApplication.Local.GetResponseUri(SPUrlZone.Default).ToString())
                            If Err.Number = 0 Then WebApp = AdminSite.OpenWeb()
                            If Err.Number = 0 Then
                                CheckContentServicePermission = ""
                            Else
                                'User is not a member of Admin group in SharePoint Server
                                _errorLog.WriteToLog("Common", "CheckUserPermissionInSharePoint()-Open Web", Err.Description)
                            End If

                        Else
                            'User is not a member of Admin group in Database Server
                            _errorLog.WriteToLog("Common", "CheckUserPermissionInSharePoint()-Get Web Application Count", Err.Description)
                        End If
                    Else
                        _errorLog.WriteToLog("Common", "CheckUserPermissionInSharePoint()-Web applicalication collection is nothing", Err.Description)

                    End If
                Else
                    _errorLog.WriteToLog("Common", "CheckUserPermissionInSharePoint()-Content Service is nothing", Err.Description)
                End If

            Else
                'Permission denied
                _errorLog.WriteToLog("Common", "CheckUserPermissionInSharePoint()-Get Content Service from Web Service", Err.Description)
            End If

            ' Resume Next never leaves the function early, so this cleanup always runs and
            ' disposes whatever web and site objects were opened, whichever stage failed.
            If Not WebApp Is Nothing Then
                WebApp.Close()
                WebApp.Dispose()
                WebApp = Nothing
            End If
            If Not AdminSite Is Nothing Then
                AdminSite.Dispose()
                AdminSite = Nothing
            End If


            If Not contentservice Is Nothing Then
                contentservice = Nothing
            End If

            ' Any non-empty result gets one extra summary log entry, in addition to the
            ' stage-specific entry written above.
            If Not CheckContentServicePermission = "" Then
                _errorLog.WriteToLog("Common", "CheckUserPermissionInSharePoint()", "Currently logged on user does not have the permission to access the Content Service.")

            End If


        End Function


        'Get the sharepoint version
        Public Function GetSharePointVersion() As String

            ' When the registry key is missing, OpenSubKey returns Nothing and the GetValue call
            ' throws. The exception message is then returned in place of a version, so callers get
            ' a string either way and cannot tell an error text from a version by its type.
            Dim strVersion As String
            strVersion = ""
            Dim regKey As Microsoft.Win32.RegistryKey

            regKey = Nothing
            Try
                regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Shared Tools\Web Server Extensions\12.0")
                Dim versionValue As String
                versionValue = regKey.GetValue("Version")
                strVersion = versionValue

            Catch ex As Exception
                strVersion = ex.Message
            Finally
                ' Finally closes the key whether or not the read succeeded. When the key was never
                ' opened, regKey is Nothing and nothing is closed.
                If Not regKey Is Nothing Then
                    regKey.Close()
                    regKey = Nothing
                End If
            End Try

            Return strVersion

        End Function

        Public Function IsInitialized() As Boolean
            Dim retvalu As Boolean = True
            Try

            Catch ex As Exception
                retvalu = False

            End Try
            Return retvalu
        End Function

        ''' <summary>
        ''' Starts the profile manager executable beside the application under the given Windows
        ''' account, waits for it to exit, and returns True when its exit code is nonzero. On any
        ''' exception the failure is logged with the user, profile and domain, and the method
        ''' returns False.
        ''' </summary>
        Public Function RunProfileManagerProcess(ByVal userdomn As String, ByVal username As String, ByVal userpassword As String, ByVal profileName As String, ByVal prscmargs As String) As Boolean
            Dim launchnewprocess As Boolean = False
            Try
                ' The password is copied into a SecureString one character at a time. A Nothing
                ' password leaves it empty, and the process is started with an empty password.
                Dim securePassword As New System.Security.SecureString()

                If Not userpassword Is Nothing Then
                    For Each Item As Char In userpassword
                        securePassword.AppendChar(Item)
                    Next
                End If
                Dim ProfileManagerPath As String = My.Application.Info.DirectoryPath & "\ARKSPProfileManager.exe"
                ' The arguments are the profile name and the extra arguments joined by a single
                ' space, so "Daily" and "/run" give "Daily /run".
                Dim executargs As String = profileName & " " & prscmargs


                ' StartInfo and Proc are typed Object, so their members bind at run time. A
                ' misspelled member is only caught when that line executes, and the error lands in
                ' the Catch below.
                Dim StartInfo As Object = New ProcessStartInfo()

                StartInfo.FileName = ProfileManagerPath
                StartInfo.Arguments = executargs
                StartInfo.Domain = userdomn
                StartInfo.UserName = username
                StartInfo.Password = securePassword
                StartInfo.LoadUserProfile = True
                ' .NET requires UseShellExecute to be False when a process is started with a user
                ' name and password. LoadUserProfile loads that account's profile for the child
                ' process.
                StartInfo.UseShellExecute = False


                Dim Proc As Object = New Diagnostics.Process()
                Proc.StartInfo = StartInfo
                Proc.EnableRaisingEvents = True
                Proc.Start()
                ' The SecureString is disposed once Start has returned, since the password is only
                ' needed while the process is being created.
                securePassword.Dispose()

                ' The loop polls every 10 milliseconds until the child exits and always runs at
                ' least once. The calling thread is blocked for the child's whole lifetime, so a
                ' UI caller stops responding until then.
                Do
                    Proc.WaitForExit(10)
                Loop While Proc.HasExited = False

                If CBool(Proc.ExitCode) Then
                    launchnewprocess = True
                End If
                StartInfo = Nothing
                Proc = Nothing

            Catch ex As Exception
                _errorLog.WriteToLog("Common", "LaunchNewProcess()", ex.Message, username, profileName, userdomn)
            End Try
            Return launchnewprocess
        End Function


        'to read the e-mail settings
        Public Function LoadEmailSettings(ByRef emailsmtp As String, ByRef emailaddress As String) As Boolean
            ' Always returns True, even when the file is missing or unreadable. In those cases
            ' emailsmtp and emailaddress keep whatever the caller passed in, so callers should
            ' preset them.
            Dim newds As New DataSet()
            Dim settingsTable As New DataTable("ServerParameters")
            Try
                ' The columns are declared before ReadXml so the table has them even when the file
                ' lacks some elements. A missing element then reads as DBNull, and ToString turns
                ' it into "", rather than the column lookup throwing.
                settingsTable.Columns.Add("Server Name")
                settingsTable.Columns.Add("Authentication Mode")
                settingsTable.Columns.Add("Username")
                settingsTable.Columns.Add("SMTP Server Name")
                settingsTable.Columns.Add("Email Sender Address")
                newds.Tables.Add(settingsTable)
                Dim selectdr As DataRow = Nothing
                If System.IO.File.Exists(AppDataPath & "\ARKSPSettings\ServerSettings.xml") Then
                    newds.ReadXml(AppDataPath & "\ARKSPSettings\ServerSettings.xml")
                    settingsTable = newds.Tables("ServerParameters")
                    ' Only the first row is read. WriteServerSettingsToXml keeps the file at a
                    ' single row, so this is the current record.
                    If Not settingsTable Is Nothing And settingsTable.Rows.Count > 0 Then
                        selectdr = settingsTable.Rows(0)
                        emailsmtp = selectdr("SMTP Server Name").ToString()
                        emailaddress = selectdr("Email Sender Address").ToString()
                    End If
                End If

            Catch ex As Exception
                _errorLog.WriteToLog("EmailServerSettings", "GetEmailSettings()", ex.Message)
            Finally
                settingsTable = Nothing
                newds = Nothing
            End Try
            Return True

        End Function

        ''' <summary>
        ''' Returns whether the name held any listed character before replacement. With replaceFlag
        ''' set, each one is also replaced by "_" in the caller's string, so "Q1/Q2: sales" returns
        ''' True and becomes "Q1_Q2_ sales". A Nothing name is logged and returns False.
        ''' </summary>
        Public Function ValidateFileNameCharacters(ByRef jobtaskname As String, ByVal replaceFlag As Boolean) As Boolean
            Dim indexvalu As Integer
            Dim hasSpecialChars As Boolean

            'special characters not allowed in a file name
            Dim specialChars() As String = New String() {"/", "\", ":", "*", "?", ChrW(34), ",", "<", ">", "|"}
            indexvalu = 0

            Try

                ' This loop only decides the result and stops at the first listed character found.
                ' Because it runs before any replacement, the result describes the string as it
                ' was passed in.
                For indexvalu = 0 To UBound(specialChars)
                    If jobtaskname.Contains(specialChars(indexvalu)) Then
                        'if string contains any of the special characters return true
                        hasSpecialChars = True
                        Exit For
                    Else
                        hasSpecialChars = False
                    End If
                Next

                'if string contains special characters replace those with _ 
                If replaceFlag Then
                    For indexvalu = 0 To UBound(specialChars)
                        If jobtaskname.Contains(specialChars(indexvalu)) Then
                            ' Replace changes every occurrence, so "a//b" becomes "a__b". The
                            ' caller's variable changes only when replaceFlag is True, because the
                            ' parameter is ByRef.
                            jobtaskname = jobtaskname.Replace(specialChars(indexvalu), "_")
                        End If
                    Next
                End If
            Catch ex As Exception
                ' This error goes through the active log writer rather than _errorLog, so this
                ' method does not depend on InitializeErrorLog having run.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CheckOrReplaceSpecialCharacters()", ex.Message)
            End Try

            Return hasSpecialChars
        End Function

        ''' <summary>
        ''' Returns True when the task name contains any listed character, so True means the name is
        ''' not acceptable. Space, dot, hyphen and underscore are all listed: "Weekly report" and
        ''' "Weekly_report" return True, and "Weekly" returns False.
        ''' </summary>
        Public Function IsValidTaskName(ByVal taskname As String) As Boolean
            Dim inde As Integer
            Dim hasSpecialChar As Boolean
            'check whether any special character is present
            Dim specialChars() As String = New String() {"~", "`", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "_", "-", "+", "=", "|", "\", "{", "}", "[", "]", ":", ";", ChrW(34), "'", "<", ",", ">", "?", "/", ".", " "}
            inde = 0
            hasSpecialChar = False
            Try
                For inde = 0 To UBound(specialChars)
                    If taskname.Contains(specialChars(inde)) Then
                        hasSpecialChar = True
                        Exit For
                    Else
                        hasSpecialChar = False
                    End If
                Next
                ' The Return is inside the Try. When Contains throws, for example for a Nothing
                ' name, the Catch logs and the function falls through without a Return, yielding
                ' the Boolean default False.
                Return hasSpecialChar
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "IsValidTaskname()", Err.Number.ToString, ex.Message + "-" + taskname)
            End Try
        End Function

        ' write the server settings into the xml file
        Public Function WriteServerSettingsToXml(ByVal pathofsettings As String, ByVal statusUpdater As ProcessStatusUpdater, ByVal settingtype As Integer, _
                                ByVal servrname As String, ByVal authmode As String, ByVal username As String, ByVal passward As String, _
                                Optional ByVal emailsmtp As String = "", Optional ByVal emailaddress As String = "", _
                                Optional ByVal dirservrname As String = "", Optional ByVal dirconnectoption As String = "", _
                                Optional ByVal dirusernm As String = "", Optional ByVal dirpwd As String = "", Optional ByVal truncdays As Integer = 2, _
                                Optional ByVal lsttruncdate As Date = #1/1/1111#, Optional ByVal truncdisabled As Boolean = False) As Boolean


            ' Rewrites the single-row settings file. It replaces only the group that settingtype
            ' names (1 server, 2 email, 3 directory, 4 truncation days and flag) and carries every
            ' other group over from the existing row. With settingtype 2, for example, the server,
            ' directory and truncation values come from the file and the passed SMTP server and
            ' sender are written. A settingtype outside 1 to 4 keeps every group from the file.
            Dim isWritten As Boolean = False
            Dim dataset As New DataSet()
            Dim settingsTable As New DataTable("ServerParameters")

            ' An empty path means the default file in the settings folder under AppDataPath, the
            ' same file that LoadEmailSettings and ReadServerSettingsFromXml read.
            If pathofsettings = "" Then
                pathofsettings = AppDataPath + "\ARKSPSettings\ServerSettings.xml"
            End If

            Try
                Dim selectdr As DataRow = Nothing
                ' The columns are declared before ReadXml so a file written before some columns
                ' existed still loads, with the missing values as DBNull. It also means a new file
                ' gets every column on its first write.
                settingsTable.Columns.Add("Server Name") 'ServerSettings
                settingsTable.Columns.Add("Authentication Mode")
                settingsTable.Columns.Add("Username")
                settingsTable.Columns.Add("SMTP Server Name") 'EmailSettings
                settingsTable.Columns.Add("Email Sender Address")
                settingsTable.Columns.Add("Directory Server Name")
                settingsTable.Columns.Add("Directory Server Connect option")
                settingsTable.Columns.Add("Directory Server User Name")
                settingsTable.Columns.Add("Database Truncation Days")
                settingsTable.Columns.Add("Last Truncation Date")
                settingsTable.Columns.Add("Truncation Disabled")


                dataset.Tables.Add(settingsTable)

                If System.IO.File.Exists(pathofsettings) Then
                    dataset.ReadXml(pathofsettings)
                    settingsTable = dataset.Tables("ServerParameters")
                    If Not settingsTable Is Nothing And settingsTable.Rows.Count > 0 Then
                        selectdr = settingsTable.Rows(0)

                        ' Each If copies a group from the stored row unless that group is the one
                        ' being updated. The passed parameters are reused as holders, so the new
                        ' row below is built from them in every case.
                        If settingtype <> 1 Then
                            'server settings
                            servrname = selectdr("Server Name").ToString()
                            authmode = selectdr("Authentication Mode").ToString()
                            username = selectdr("Username").ToString()
                        End If

                        If settingtype <> 2 Then
                            'Email settings
                            emailsmtp = selectdr("SMTP Server Name").ToString()
                            emailaddress = selectdr("Email Sender Address").ToString()
                        End If

                        If settingtype <> 3 Then
                            'Directory settings
                            dirservrname = selectdr("Directory Server Name").ToString()
                            dirconnectoption = selectdr("Directory Server Connect option").ToString()
                            dirusernm = selectdr("Directory Server User Name").ToString()
                        End If
                        If settingtype <> 4 Then
                            If Not IsDBNull(selectdr("Database Truncation Days")) Then
                                ' The stored text is converted to the Integer parameter. A
                                ' non-numeric value throws, so the Catch logs it and nothing is
                                ' written.
                                truncdays = selectdr("Database Truncation Days").ToString
                            End If

                            If Not IsDBNull(selectdr("Truncation Disabled")) Then
                                ' The flag is written below as 1 or 0. Its text converts to
                                ' Boolean, so "1" reads as True and "0" as False.
                                truncdisabled = IIf(selectdr("Truncation Disabled").ToString, True, False)
                            End If
                        End If

                        'if truncation has been done already, it will have a value
                        If lsttruncdate = #1/1/1111# Then
                            If Not IsDBNull(selectdr("Last Truncation Date")) Then
                                lsttruncdate = CDate(selectdr("Last Truncation Date"))
                            End If
                        End If
                        'To update the new settings
                        settingsTable.Rows.Remove(selectdr)
                        selectdr = Nothing
                    End If
                End If

                selectdr = settingsTable.NewRow()

                selectdr("Server Name") = servrname
                selectdr("Authentication Mode") = authmode
                selectdr("Username") = username

                selectdr("SMTP Server Name") = emailsmtp
                selectdr("Email Sender Address") = emailaddress

                selectdr("Directory Server Name") = dirservrname
                selectdr("Directory Server Connect option") = dirconnectoption
                selectdr("Directory Server User Name") = dirusernm

                selectdr("Database Truncation Days") = truncdays
                selectdr("Truncation Disabled") = IIf(truncdisabled, 1, 0)
                ' With the sentinel date still in place, the column is left DBNull. Readers check
                ' IsDBNull and then leave their date output unchanged.
                If lsttruncdate <> #1/1/1111# Then
                    selectdr("Last Truncation Date") = lsttruncdate
                End If

                settingsTable.Rows.Add(selectdr)
                ' WriteXml writes the whole dataset. Any other table that ReadXml found in the
                ' file is written back along with ServerParameters.
                dataset.AcceptChanges()
                dataset.WriteXml(pathofsettings)
                selectdr = Nothing

                ' Passwords are never put in the XML. For SQL Authentication (settingtype 1) or a
                ' specific directory account (settingtype 3), the password goes to the Windows
                ' profile store under the user name, updating an existing entry or adding a new
                ' one.
                If settingtype = 1 Then
                    If authmode = "SQL Authentication" Then
                        If WindowsProfileStore.CredentialExists(username) Then
                            WindowsProfileStore.UpdateCredential(username, passward)
                        Else
                            WindowsProfileStore.AddCredential(username, passward)
                        End If
                    End If

                ElseIf settingtype = 3 Then
                    If dirconnectoption = "Specific user account" Then
                        If WindowsProfileStore.CredentialExists(dirusernm) Then
                            WindowsProfileStore.UpdateCredential(dirusernm, dirpwd)
                        Else
                            WindowsProfileStore.AddCredential(dirusernm, dirpwd)
                        End If
                    End If
                End If

                ' isWritten becomes True only after the XML write and any credential update have
                ' finished. An exception after WriteXml still returns False, even though the file
                ' has already changed.
                isWritten = True
            Catch ex As Exception
                _errorLog.WriteToLog("Common", "WriteServerSettingsintoXML()", ex.Message)
            End Try
            Return isWritten

        End Function

        'to get the server settings from xml
        Public Function ReadServerSettingsFromXml(ByVal pathofsettings As String, Optional ByRef servrname As String = "", Optional ByRef authenticationmode As String = "", _
                               Optional ByRef sqlusername As String = "", Optional ByRef sqlpwd As String = "", Optional ByRef smptsvrname As String = "", _
                               Optional ByRef emailaddress As String = "", Optional ByRef dirservrname As String = "", Optional ByRef dirconnectoption As String = "", _
                               Optional ByRef dirusernm As String = "", Optional ByRef dirpwd As String = "", Optional ByRef truncdays As Integer = 2, _
                               Optional ByRef lsttruncdate As Date = #1/1/1111#, Optional ByRef truncdisabled As Boolean = False) As Boolean
            ' Fills every ByRef output from the first row, then swaps in user names and passwords
            ' from the Windows profile store. It returns True whenever no exception occurs,
            ' including when the file is missing, in which case every output keeps the caller's
            ' value.
            Dim isRead As Boolean = False
            Dim dataset As New DataSet()
            Dim settingsTable As New DataTable("ServerParameters")
            ' An empty path means the same default file that WriteServerSettingsToXml writes.
            If pathofsettings = "" Then
                pathofsettings = AppDataPath + "\ARKSPSettings\ServerSettings.xml"
            End If
            Try

                settingsTable.Columns.Add("Server Name") 'ServerSettings
                settingsTable.Columns.Add("Authentication Mode")
                settingsTable.Columns.Add("Username")
                settingsTable.Columns.Add("SMTP Server Name") 'EmailSettings
                settingsTable.Columns.Add("Email Sender Address")
                settingsTable.Columns.Add("Directory Server Name")
                settingsTable.Columns.Add("Directory Server Connect option")
                settingsTable.Columns.Add("Directory Server User Name")
                settingsTable.Columns.Add("Database Truncation Days")
                settingsTable.Columns.Add("Last Truncation Date")
                settingsTable.Columns.Add("Truncation Disabled")
                dataset.Tables.Add(settingsTable)
                Dim selectdr As DataRow = Nothing

                If System.IO.File.Exists(pathofsettings) Then
                    dataset.ReadXml(pathofsettings)
                    settingsTable = dataset.Tables("ServerParameters")
                    If settingsTable IsNot Nothing AndAlso settingsTable.Rows.Count > 0 Then
                        selectdr = settingsTable.Rows(0)
                        servrname = selectdr("Server Name").ToString()
                        authenticationmode = selectdr("Authentication Mode").ToString()
                        sqlusername = selectdr("Username").ToString()
                        ' Only the SQL Authentication mode loads a stored password. For other
                        ' modes sqlpwd keeps the caller's value, and the user name stays as read
                        ' from the XML.
                        If authenticationmode = "SQL Authentication" Then
                            If WindowsProfileStore.CredentialExists(sqlusername) Then
                                ' The stored credential's user name replaces the one read from the
                                ' file, so sqlusername ends up as whatever was saved in the
                                ' profile store under that key.
                                Dim credentials As NetworkCredential = CType(WindowsProfileStore.GetCredential(sqlusername), NetworkCredential)
                                sqlusername = credentials.UserName
                                sqlpwd = credentials.Password
                                credentials = Nothing
                            End If
                        End If
                        smptsvrname = selectdr("SMTP Server Name").ToString()
                        emailaddress = selectdr("Email Sender Address").ToString()
                        dirservrname = selectdr("Directory Server Name").ToString()
                        dirconnectoption = selectdr("Directory Server Connect option")
                        dirusernm = selectdr("Directory Server User Name")

                        ' A specific directory account without a stored credential is logged, and
                        ' dirpwd keeps the caller's value. The SQL account has no such log entry.
                        If dirconnectoption = "Specific user account" Then
                            If WindowsProfileStore.CredentialExists(dirusernm) Then
                                Dim credentials As NetworkCredential = CType(WindowsProfileStore.GetCredential(dirusernm), NetworkCredential)
                                dirusernm = credentials.UserName
                                dirpwd = credentials.Password
                                credentials = Nothing
                            Else
                                _errorLog.WriteToLog("Common", "GetServerSettingsFromXML()", "Windows stored profile not found for username " & dirusernm)
                            End If
                        End If
                        'for truncation
                        If Not IsDBNull(selectdr("Truncation Disabled")) Then
                            truncdisabled = IIf(selectdr("Truncation Disabled"), True, False)
                        End If


                        ' When the file has no truncation days, the output is set to 2 explicitly
                        ' rather than left at the caller's value, which differs from how the other
                        ' outputs are handled.
                        If Not IsDBNull(selectdr("Database Truncation Days")) Then
                            truncdays = CInt(selectdr("Database Truncation Days"))
                        Else
                            truncdays = 2 ' the default is set as 2 days
                        End If
                        'trunc date
                        If Not IsDBNull(selectdr("Last Truncation Date")) Then
                            lsttruncdate = CDate(selectdr("Last Truncation Date"))
                        End If

                    End If
                End If

                isRead = True
            Catch ex As Exception
                _errorLog.WriteToLog("Common", "GetServerSettingsFromXML()", ex.Message)
            Finally
                ' The table and dataset are disposed on every path, including after a read error.
                ' The ByRef outputs are plain strings and values, so they stay valid afterwards.
                If Not settingsTable Is Nothing Then
                    settingsTable.Dispose()
                    settingsTable = Nothing
                End If
                If Not dataset Is Nothing Then
                    dataset.Dispose()
                    dataset = Nothing
                End If
            End Try

            Return isRead

        End Function


        'get active directory server group members
        Public Sub GetAdGroupMembers(ByVal domain As String, ByVal adminusername As String, ByVal adminpassword As String, ByVal groupname As String, _
                                 ByVal sid As String, ByRef grpmembers As List(Of String))

            ' Finds the group whose objectSid equals sid in the global catalog, binds to each
            ' member's distinguished name over LDAP, and appends one display name per member to
            ' grpmembers. Every failure is logged and the method carries on, so a member can be
            ' appended as a raw distinguished name or a bare CN, or be missing when the whole
            ' search failed. groupname appears only in log text.
            Dim validpath As String
            Dim namingContext As String
            Dim rootentry As DirectoryEntry = Nothing
            Dim searcher As DirectorySearcher = Nothing
            validpath = ""
            namingContext = ""
            Dim propertiesToLoad As String() = {"name", "objectsid", "member"}
            ' The filter is built by concatenation, so sid has to be in a form the directory
            ' accepts as an objectSid value. The group is matched by SID, not by name.
            Dim efilter As String = "(&(ObjectClass=group)(objectSid=" & sid & "))"
            Dim propn As String = ""
            validpath = "GC://" & domain

            If domain <> "" Then
                validpath = validpath & "/"
            End If

            validpath = validpath & "RootDSE"
            Try
                rootentry = New DirectoryEntry(validpath)
                'Set the authentication if required 
                If adminusername <> "" Then
                    rootentry.Username = ReportHelpers.ConvertAdDistinguishedName(1, adminusername)
                    rootentry.Password = adminpassword
                    ' Secure authentication with explicit credentials is used only when a user
                    ' name is given. Otherwise each bind runs as the account of the current
                    ' process.
                    rootentry.AuthenticationType = AuthenticationTypes.Secure
                End If

                Try
                    namingContext = rootentry.Properties("DefaultNamingContext").Value.ToString()
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "Error in retrieving naming context", ex.Message, validpath)
                End Try
                validpath = "GC://" & domain
                If namingContext <> "" Then
                    If domain <> "" Then
                        validpath = validpath & "/"
                    End If
                    validpath = validpath & namingContext
                End If
                If rootentry IsNot Nothing Then rootentry.Dispose()
                rootentry = Nothing
                Try
                    rootentry = New DirectoryEntry(validpath)
                    'Set the authentication if required 
                    If adminusername <> "" Then
                        rootentry.Username = ReportHelpers.ConvertAdDistinguishedName(1, adminusername)
                        rootentry.Password = adminpassword
                        rootentry.AuthenticationType = AuthenticationTypes.Secure
                    End If

                    Try
                        searcher = New DirectorySearcher(rootentry, efilter, propertiesToLoad)
                        Try
                            Dim results As SearchResultCollection = searcher.FindAll()

                            If results.Count >= 1 Then

                                For Each result As SearchResult In results

                                    ' The member attribute holds distinguished names. A group with
                                    ' no members is logged once and appends nothing.
                                    If result.Properties("member").Count >= 1 Then
                                        For Each member As Object In result.Properties("member")

                                            propn = member.ToString
                                            Try
                                                ' rootentry is reused for each member without
                                                ' disposing the search root first, because the
                                                ' searcher still holds that entry and disposes it
                                                ' after the search.
                                                rootentry = Nothing
                                                validpath = "LDAP://" & domain
                                                If domain <> "" Then
                                                    validpath = validpath & "/"
                                                End If

                                                validpath = validpath & propn

                                                rootentry = New DirectoryEntry(validpath)

                                                'Set the authentication if required 
                                                If adminusername <> "" Then
                                                    rootentry.Username = ReportHelpers.ConvertAdDistinguishedName(1, adminusername)
                                                    rootentry.Password = adminpassword
                                                    rootentry.AuthenticationType = AuthenticationTypes.Secure
                                                End If

                                                propn = rootentry.Name
                                                ' The entry's Name is its relative name, such as
                                                ' CN=Ann Lee, and the code keeps the text after
                                                ' "CN=", giving "Ann Lee". The length argument fits
                                                ' only when "CN=" starts the name.
                                                propn = propn.Substring(propn.IndexOf("CN=") + 3, propn.Length - 3)

                                                'Convert to name of the account for display purpose
                                                Dim usertype As Type = GetType(NTAccount)
                                                Dim account As IdentityReference
                                                Dim sidObj As SecurityIdentifier
                                                Try
                                                    ' The SecurityIdentifier constructor throws for text
                                                    ' that is not a SID string, such as "Ann Lee". The
                                                    ' Catch logs that, and the plain CN text is kept as
                                                    ' the display name.
                                                    sidObj = New SecurityIdentifier(propn)

                                                    'check if the SID is an account SID
                                                    If sidObj.IsAccountSid Then
                                                        account = sidObj.Translate(usertype)
                                                        propn = account.ToString
                                                    End If
                                                Catch er As Exception
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "Error in finding name of SID", er.Message, propn)
                                                End Try
                                                usertype = Nothing
                                                account = Nothing
                                                sidObj = Nothing
                                                rootentry.Dispose()
                                                rootentry = Nothing

                                            Catch er As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "Error in find of ads path to retrieve member properties", er.Message, validpath)
                                                If rootentry IsNot Nothing Then rootentry.Dispose()

                                            End Try
                                            grpmembers.Add(propn)
                                        Next
                                    Else
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "No members found for the given group", groupname)
                                    End If

                                Next
                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "No matching group found, since search result is zero", groupname)
                            End If
                            results.Dispose()
                            results = Nothing
                        Catch er As Exception

                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "Error in find of ads path to retrieve properties", er.Message, validpath)
                        End Try
                    Catch er As Exception

                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "Error in search of ads path to retrieve properties", er.Message, validpath)
                    End Try
                    ' Disposing SearchRoot releases the search root entry that rootentry no longer
                    ' points to, and the searcher is disposed after it.
                    If searcher IsNot Nothing Then
                        searcher.SearchRoot.Dispose()
                        searcher.Dispose()
                    End If
                    searcher = Nothing
                Catch er As Exception

                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "Error in binding to ads path to retrieve properties", er.Message, validpath)

                End Try
                If rootentry IsNot Nothing Then rootentry.Dispose()
                rootentry = Nothing
            Catch er As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADGroupMembers()", "Error in binding to ads path to retrieve naming context", er.Message, validpath)
            End Try
            rootentry = Nothing

        End Sub

        'Get Users information From Active directory using the global catalog
        Public Sub GetAdUserProperties(ByVal domain As String, ByVal adminusername As String, ByVal adminpassword As String, _
                         ByVal accountName As String, ByVal sid As String, _
                         ByRef fullnem As String, ByRef usernme As String, ByRef title As String, ByRef company As String, ByRef namingContextFailed As Boolean)

            ' Looks the user up by SID in the global catalog and fills the four outputs from the
            ' match. If any output is still empty, or there is no match,
            ' GetAdUserPropertiesUsingLdap fills only the empty ones from the domain copy.
            ' namingContextFailed is only ever set to True, when the naming context cannot be read; the
            ' caller has to reset it.
            Dim validpath As String
            Dim namingContext As String
            Dim rootentry As DirectoryEntry = Nothing
            Dim searcher As DirectorySearcher = Nothing
            validpath = ""
            namingContext = ""
            Dim entry As DirectoryEntry
            Dim propertiesToLoad As String() = {"name", "displayName", "title", "company"}
            ' The lookup is by SID alone. accountName appears only in log text and is forwarded to
            ' the LDAP fallback.
            Dim userFilter As String = "(&(objectClass=user)(objectSid=" & sid & "))"
            validpath = "GC://" & domain

            If domain <> "" Then
                validpath = validpath & "/"
            End If

            validpath = validpath & "RootDSE"
            Try
                rootentry = New DirectoryEntry(validpath)
                'Set the authentication if required 
                If adminusername <> "" Then
                    rootentry.Username = ReportHelpers.ConvertAdDistinguishedName(1, adminusername)
                    rootentry.Password = adminpassword
                    rootentry.AuthenticationType = AuthenticationTypes.Secure
                End If

                Try
                    ' Unlike the group lookup, a failure to read the naming context skips the
                    ' search entirely, sets namingContextFailed, and leaves all four outputs as
                    ' the caller passed them.
                    namingContext = rootentry.Properties("DefaultNamingContext").Value.ToString()
                    validpath = "GC://" & domain
                    If namingContext <> "" Then
                        If domain <> "" Then
                            validpath = validpath & "/"
                        End If
                        validpath = validpath & namingContext
                    End If
                    rootentry = Nothing


                    Try

                        rootentry = New DirectoryEntry(validpath)
                        'Set the authentication if required 
                        If adminusername <> "" Then
                            rootentry.Username = ReportHelpers.ConvertAdDistinguishedName(1, adminusername)
                            rootentry.Password = adminpassword
                            rootentry.AuthenticationType = AuthenticationTypes.Secure
                        End If
                        Dim res As SearchResultCollection
                        Try
                            searcher = New DirectorySearcher(rootentry, userFilter, propertiesToLoad)

                            Try
                                res = Nothing
                                Try
                                    ' A FindAll failure is logged and leaves res as Nothing, which
                                    ' sends control to the no-match branch below and so to the
                                    ' LDAP fallback.
                                    res = searcher.FindAll()
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserProperties()", "Error in find of ads path to retrieve properties", ex.Message, validpath)
                                End Try
                                If res IsNot Nothing AndAlso res.Count >= 1 Then
                                    Try
                                        ' A missing attribute has a Nothing value, and CStr turns
                                        ' that into "", which triggers the fallback. When several
                                        ' entries match, each pass overwrites the outputs, so the
                                        ' last match wins.
                                        For Each result As SearchResult In res
                                            entry = result.GetDirectoryEntry
                                            fullnem = CStr(entry.Properties("displayName").Value)
                                            usernme = CStr(entry.Properties("name").Value)
                                            title = CStr(entry.Properties("title").Value)
                                            company = CStr(entry.Properties("company").Value)
                                            entry = Nothing
                                            ' Or evaluates every test. Any one empty output is
                                            ' enough to call the LDAP lookup, which fills only the
                                            ' outputs still empty and leaves the others as this
                                            ' match set them.
                                            If fullnem = "" Or usernme = "" Or title = "" Or company = "" Then
                                                GetAdUserPropertiesUsingLdap(domain, adminusername, adminpassword, accountName, sid, fullnem, usernme, title, company)
                                            End If
                                        Next
                                    Catch er As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserProperties()", "Error while retrieving properties", er.Message, accountName)
                                    End Try
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserProperties()", "No matching user found, since search result is zero", accountName)
                                    ' With no match, the outputs still hold the caller's values,
                                    ' so the fallback runs only when at least one of them was
                                    ' passed in empty.
                                    If fullnem = "" Or usernme = "" Or title = "" Or company = "" Then
                                        GetAdUserPropertiesUsingLdap(domain, adminusername, adminpassword, accountName, sid, fullnem, usernme, title, company)
                                    End If
                                End If

                                If res IsNot Nothing Then res.Dispose()
                                res = Nothing
                            Catch er As Exception

                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserProperties()", "Error in find of ads path to retrieve properties", er.Message, validpath)
                            End Try
                        Catch er As Exception

                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserProperties()", "Error in search of ads path to retrieve properties", er.Message, validpath)

                        End Try
                        searcher = Nothing
                    Catch er As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserProperties()", "Error in binding to ads path to retrieve properties", er.Message, validpath)
                    End Try
                    rootentry = Nothing

                Catch er As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserProperties()", "Error in retrieving naming context", er.Message, validpath)
                    namingContextFailed = True
                End Try
            Catch er As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserProperties()", "Error in binding to ads path to retrieve naming context", er.Message, validpath)
            End Try

            rootentry = Nothing

        End Sub

        'Get Users information From Active directory using LDAP
        Public Sub GetAdUserPropertiesUsingLdap(ByVal domain As String, ByVal adminusername As String, ByVal adminpassword As String, ByVal accountName As String, ByVal sid As String, ByRef fullnem As String, ByRef usernme As String, ByRef title As String, ByRef company As String)
            Dim validpath As String
            Dim namingContext As String
            Dim rootentry As DirectoryEntry = Nothing
            Dim searcher As DirectorySearcher = Nothing
            validpath = ""
            namingContext = ""
            Dim entry As DirectoryEntry

            Dim propertiesToLoad As String() = {"name", "displayName", "title", "company"}
            Dim userFilter As String = "(&(objectClass=user)(objectSid=" & sid & "))"
            validpath = "GC://" & domain

            If domain <> "" Then
                validpath = validpath & "/"
            End If

            validpath = validpath & "RootDSE"
            Try
                rootentry = New DirectoryEntry(validpath)
                'Set the authentication if required 
                If adminusername <> "" Then
                    rootentry.Username = ReportHelpers.ConvertAdDistinguishedName(1, adminusername)
                    rootentry.Password = adminpassword
                    rootentry.AuthenticationType = AuthenticationTypes.Secure
                End If

                Try
                    namingContext = rootentry.Properties("DefaultNamingContext").Value.ToString()
                    validpath = "LDAP://" & domain
                    If namingContext <> "" Then
                        If domain <> "" Then
                            validpath = validpath & "/"
                        End If
                        validpath = validpath & namingContext
                    End If
                    rootentry = Nothing
                    Try

                        rootentry = New DirectoryEntry(validpath)
                        'Set the authentication if required 
                        If adminusername <> "" Then
                            rootentry.Username = ReportHelpers.ConvertAdDistinguishedName(1, adminusername)
                            rootentry.Password = adminpassword
                            rootentry.AuthenticationType = AuthenticationTypes.Secure
                        End If
                        Dim res As SearchResultCollection
                        Try
                            searcher = New DirectorySearcher(rootentry, userFilter, propertiesToLoad)

                            Try
                                res = Nothing
                                Try
                                    ' A FindAll failure is not logged here. With res still
                                    ' Nothing, the Count test below throws, and the enclosing
                                    ' handler logs it as a find error.
                                    res = searcher.FindAll()
                                Catch ex As Exception
                                End Try
                                If res.Count >= 1 Then
                                    Try
                                        For Each result As SearchResult In res
                                            entry = result.GetDirectoryEntry
                                            ' Each test guards one output, so a value the caller
                                            ' already has is never replaced, even when this entry
                                            ' holds a different one.
                                            If fullnem = "" Then
                                                fullnem = CStr(entry.Properties("displayName").Value)
                                            End If
                                            If usernme = "" Then
                                                usernme = CStr(entry.Properties("name").Value)
                                            End If
                                            If title = "" Then
                                                title = CStr(entry.Properties("title").Value)
                                            End If
                                            If company = "" Then
                                                company = CStr(entry.Properties("company").Value)
                                            End If
                                        Next
                                    Catch er As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserPropertiesUsingLDAP()", "Error while retrieving properties", er.Message, accountName)
                                    End Try
                                Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserPropertiesUsingLDAP()", "No matching user found, since search result is zero", accountName)
                                End If

                                res.Dispose()
                                res = Nothing
                            Catch er As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserPropertiesUsingLDAP()", "Error in find of ads path to retrieve properties", er.Message, validpath)
                            End Try
                        Catch er As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserPropertiesUsingLDAP()", "Error in search of ads path to retrieve properties", er.Message, validpath)
                        End Try
                        searcher = Nothing
                    Catch er As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserPropertiesUsingLDAP()", "Error in binding to ads path to retrieve properties", er.Message, validpath)
                    End Try
                    rootentry = Nothing
                Catch er As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserPropertiesUsingLDAP()", "Error in retrieving naming context", er.Message, validpath)
                End Try
            Catch er As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "GetADUserPropertiesUsingLDAP()", "Error in binding to ads path to retrieve naming context", er.Message, validpath)
            End Try
            rootentry = Nothing
        End Sub

        ''' <summary>
        ''' Returns True only when the IIS log folder settings file exists, reads without error and
        ''' has at least one row. A missing file, an empty table and a read error all give False,
        ''' which callers treat as using the default log settings.
        ''' </summary>
        Public Function CheckIisLogUsageSettings() As Boolean
            Dim dt As New DataTable("IISLogFilePathTable")
            Dim usesIisLogs As Boolean

            'To hold the path of the IIS log directory settings file
            Dim strpthxmlname As String = ""

            Dim ds As New DataSet("IISLogFilesPath")
            usesIisLogs = False

            Try

                ' The settings path is built from AppDataPath at call time, so it follows a data
                ' folder change without a restart.
                strpthxmlname = Path.Combine(Path.Combine(AppDataPath, "ARKSPSettings"), "IISLogFilesDirectory.xml")

                If System.IO.File.Exists(strpthxmlname) Then
                    'Add required columns to the table..
                    dt.Columns.Add("Front-end Web Server")
                    dt.Columns.Add("IIS log directory")
                    'Add the table to the dataset..
                    ds.Tables.Add(dt)
                    'Read the XML file to the DS..
                    ds.ReadXml(strpthxmlname)
                    'Get the table from the DS..
                    dt = ds.Tables(0)
                    If dt.Rows.Count > 0 Then
                        'returns true if the settings file exists and contains front end servers
                        usesIisLogs = True

                    Else
                        'returns false if the settings file exists and has no front end servers
                        usesIisLogs = False

                    End If
                Else
                    'if the settings file is not there the default log settings are used; returns false
                    usesIisLogs = False
                End If


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CheckIISLogUsageSettings()", "Unable to read the file IISLogFilesPathSettings.xml")
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CheckIISLogUsageSettings()", ex.Message)
                usesIisLogs = False
            End Try


            Return usesIisLogs
        End Function

        ''' <summary>
        ''' Sends one message with one attachment through the given SMTP server and returns True
        ''' only when Send completes. toAddresses is a semicolon list and empty entries are skipped,
        ''' so a;;b; adds two recipients. Error text goes both to LastEmailError and to the caller's
        ''' errorList.
        ''' </summary>
        Public Function SendEmail2(ByVal fromAddress As String, ByVal toAddresses As String, ByVal subject As String, ByVal body As String, _
                                ByVal ccAddress As String, ByVal smtpServerName As String, ByVal attachfileName As String, _
                                Optional ByVal zipfileName As String = "", Optional ByRef errorList As String = "") As Boolean

            Dim smtpServerNme As String = ""
            Dim mailAttachment As Attachment = Nothing
            Dim smtpMail As SmtpClient
            Dim mailSent As Boolean = False
            Dim separator As Char = ";"c
            Dim errormessage As String = ""
            Dim isZipped As Boolean = False
            Dim sendmessage As MailMessage
            Try

                ' LastEmailError is cleared first so a successful send leaves it empty. Its final
                ' value is set after the Try block, whatever the outcome.
                LastEmailError = ""
                smtpServerNme = smtpServerName
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "SendEmail()", "recipients=" + toAddresses)

                ' Without an SMTP server name, nothing is sent and the method returns False. The
                ' reason is only logged, and errormessage stays empty.
                If Not String.IsNullOrEmpty(smtpServerNme) Then
                    'Notification through the configured Smtp Server
                    sendmessage = New MailMessage
                    ' A malformed sender or recipient makes the MailAddress constructor or To.Add
                    ' throw. The outer Catch logs it, the method returns False, and errormessage
                    ' is still empty.
                    sendmessage.[From] = New MailAddress(fromAddress)
                    For Each s As String In toAddresses.Split(separator)
                        If Not String.IsNullOrEmpty(s) Then
                            sendmessage.To.Add(s)
                        End If
                    Next

                    sendmessage.Subject = subject
                    sendmessage.Body = body


                    ' Zipping happens only when both the file list and the zip name are given. The
                    ' attachment is created only when ZipFilesAndFolders2 reports success.
                    If Not String.IsNullOrEmpty(zipfileName) Then
                        If Not String.IsNullOrEmpty(attachfileName) And Not String.IsNullOrEmpty(zipfileName) Then
                            isZipped = ZipFilesAndFolders2(attachfileName, zipfileName)
                        End If
                        If isZipped Then
                            mailAttachment = New Attachment(zipfileName)
                        End If

                    Else
                        ' With no zip name, attachfileName is attached as a single file. Its
                        ' semicolon list form is used only on the zip path.
                        mailAttachment = New Attachment(attachfileName)
                    End If
                    sendmessage.Attachments.Add(mailAttachment)


                    ' Only SMTP errors are handled here. SmtpFailedRecipientsException derives
                    ' from SmtpException, so its Catch has to come first or the per-recipient
                    ' details would never be reached.
                    Try
                        smtpMail = New SmtpClient(smtpServerNme)
                        smtpMail.Send(sendmessage)
                        mailSent = True
                        sendmessage.Attachments.Clear()
                    Catch ex1 As SmtpFailedRecipientsException
                        mailSent = False
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "SendEmail()", ex1.Message)
                        errormessage = "Failed to deliver message to following recipients."
                        ' errormessage gets a heading followed by one failed recipient per line,
                        ' so two bad addresses give the heading plus two lines.
                        For j As Integer = 0 To ex1.InnerExceptions.Length - 1
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "SendEmail()", "Failed to deliver message to " & ex1.InnerExceptions(j).FailedRecipient)
                            errormessage = errormessage & vbNewLine & ex1.InnerExceptions(j).FailedRecipient
                        Next j
                    Catch ex2 As SmtpException
                        mailSent = False
                        errormessage = ex2.Message
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "SendEmail()", "SMTPException", ex2.Message)
                    End Try


                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "SendEmail()", "SMTP Server name is not set. Go to Tools menu and click E-Mail Settings to Enter SMTP Server name.")
                    mailSent = False

                End If

            Catch ex As Exception
                mailSent = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "SendEmail()", ex.Message, toAddresses)
            Finally
                ' Disposing the attachment closes the file it opened, so the zip or report file
                ' can be deleted or rewritten after the call.
                If mailAttachment IsNot Nothing Then
                    mailAttachment.Dispose()
                End If
                sendmessage = Nothing
                smtpMail = Nothing

            End Try
            LastEmailError = errormessage
            ' errorList accumulates across calls. When it already has text, a newline and this
            ' call's message are added even when that message is empty, so "A" plus a success
            ' gives "A" and a trailing newline.
            If errorList <> "" Then
                errorList = errorList + vbNewLine & errormessage
            Else
                errorList = errormessage
            End If
            Return mailSent

        End Function

        'used to zip single or multiple file(s) and folder(s)
        Public Function ZipFilesAndFolders2(ByVal pathSource As String, ByVal pathTarget As String) As Boolean
            ' Builds a System.IO.Packaging package, a zip that also carries a content-types part,
            ' at pathTarget from a semicolon list of files and folders. Entry names are relative
            ' to each source's root. Returns True once the package is opened and closed, even if
            ' single files failed, because AddFilesAndFolder and AddFileToZip log and swallow
            ' their own errors.
            Dim separator As Char = ";"c
            Dim sourceFile As FileInfo
            Dim zipPackage As Package
            Dim rtnval As Boolean
            Dim sourcePath As String
            Try
                rtnval = False
                'Delete the target file if it exists
                If Not String.IsNullOrEmpty(pathTarget) Then
                    Try
                        If File.Exists(pathTarget) Then
                            File.Delete(pathTarget)
                        End If
                    Catch zipIoex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "ZipFilesAndFolders()", "File delete-" + zipIoex.Message)
                    End Try
                End If
                ' An empty or invalid pathTarget makes Package.Open throw, and the Catch returns
                ' False.
                zipPackage = Package.Open(pathTarget, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                'Add all the files and folders of the source path(s)
                For Each sourcePath In pathSource.Split(separator)
                    If Directory.Exists(sourcePath) Then
                        ' For a folder source, entries are relative to that folder, so the
                        ' folder's own name is not in the zip. For a file source, the root is the
                        ' file's folder, so the entry is just the file name.
                        _zipRootPath = sourcePath
                        AddFilesAndFolder(sourcePath, zipPackage)
                    ElseIf File.Exists(sourcePath) Then
                        sourceFile = New FileInfo(sourcePath)
                        _zipRootPath = sourceFile.Directory.FullName
                        AddFilesAndFolder(sourcePath, zipPackage)
                    End If
                Next

                rtnval = True
                zipPackage.Flush()
                zipPackage.Close()
            Catch ze As Exception
                rtnval = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "ZipFilesAndFolders()", ze.Message)
            End Try
            Return rtnval
        End Function

        'To add the file(s) or the folder with its directory structure to the zip
        Private Sub AddFilesAndFolder(ByVal pathSource As String, ByVal zipPackage As Package)
            ' Recurses through folders and adds every file as a part. Empty folders add nothing,
            ' because a package holds only file parts.
            Dim entryName As String = ""
            Dim filePath, subFolder As String

            Try

                If Directory.Exists(pathSource) Then
                    'Files included in the folder
                    If Directory.GetFiles(pathSource).Length > 0 Then
                        For Each filePath In Directory.GetFiles(pathSource)
                            ' The root plus one separator is cut off. With root C:\Exp\Run1, the
                            ' file C:\Exp\Run1\sub\b.txt becomes the entry sub\b.txt.
                            entryName = filePath.Substring(_zipRootPath.Length + 1, filePath.Length - _zipRootPath.Length - 1)
                            AddFileToZip(entryName, filePath, zipPackage)
                        Next

                    End If
                    'if folder contains sub folders
                    If Directory.GetDirectories(pathSource).Length > 0 Then
                        For Each subFolder In Directory.GetDirectories(pathSource)
                            AddFilesAndFolder(subFolder, zipPackage)
                        Next
                        Return
                    End If
                ElseIf File.Exists(pathSource) Then
                    entryName = pathSource.Substring(_zipRootPath.Length + 1, pathSource.Length - _zipRootPath.Length - 1)
                    AddFileToZip(entryName, pathSource, zipPackage)
                End If

            Catch ae As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "AddFilesAndFolder()", ae.Message)
            End Try

        End Sub

        'To add the file into ZIP
        Private Sub AddFileToZip(ByVal entryName As String, ByVal filePath As String, ByVal zipPackage As Package)
            Dim contentType As String
            Dim uriFileName As String = ""
            contentType = ""
            Dim fileBytes As Byte()
            Dim packagePart As PackagePart
            Dim partUri As Uri
            Try

                ' Spaces become underscores in the part name, so "my report.xml" is stored as
                ' "my_report.xml". Names differing only by space versus underscore therefore map
                ' to the same part.
                If entryName.Contains(" ") Then
                    uriFileName = entryName.Replace(" ", "_")
                Else
                    uriFileName = entryName
                End If
                'creating URI address for the file
                partUri = PackUriHelper.CreatePartUri(New Uri(uriFileName, UriKind.Relative))

                'if the part already exists in the package it is replaced
                If zipPackage.PartExists(partUri) Then zipPackage.DeletePart(partUri)

                contentType = "application/zip"

                ' Only the listed extensions get a specific content type. Others, such as ".jpg"
                ' (only ".jpeg" is listed) or ".xlsx", are stored as application/octet-stream.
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
                    Case ".doc", ".docx"
                        contentType = "application/msword"
                    Case ".ppt"
                        contentType = "application/vnd.ms-powerpoint"
                    Case ".xls"
                        contentType = "application/vnd.ms-excel"
                    Case Else
                        'If not found make it as binary
                        contentType = "application/octet-stream"

                End Select

                packagePart = zipPackage.CreatePart(partUri, contentType, CompressionOption.Normal)

                ' The whole file is read into memory and written into the part's stream with
                ' normal compression. A read error is logged, and the part may stay in the package
                ' empty.
                fileBytes = File.ReadAllBytes(filePath)
                packagePart.GetStream().Write(fileBytes, 0, fileBytes.Length)
            Catch ae As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "AddFileToZip()", ae.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Checks each semicolon-separated address for exactly one "@", a non-empty local and
        ''' domain part, and a domain with text on both sides of its first dot. It stops at the
        ''' first bad address, showing a message when showMessage is True, and returns False. A
        ''' trailing semicolon leaves an empty last entry, which fails. A Nothing argument throws to
        ''' the caller.
        ''' </summary>
        Public Function ValidateEmailAddresses(ByVal addresses As String, Optional ByVal showMessage As Boolean = False) As Boolean
            Dim isValid As Boolean = False
            Dim address As String = ""
            Dim recipients() As String = Nothing
            Dim partIndex As Integer
            Dim domainParts() As String
            Dim addressParts() As String
            Dim mailPart As String
            Dim chrs1() As Char
            If addresses.Contains(";") Then
                chrs1 = New Char() {";"c}
                recipients = addresses.Split(chrs1)
            Else
                'single recipient
                Array.Resize(recipients, 1)
                recipients(0) = addresses
            End If

            For Each address In recipients
                If address.Contains("@") Then
                    chrs1 = New Char() {"@"c}
                    addressParts = address.Split(chrs1)
                    partIndex = 0

                    If addressParts.Length <= 2 Then
                        For Each mailPart In addressParts
                            If mailPart = "" Then
                                'One of the parts is empty
                                isValid = False
                                If showMessage Then
                                    MessageBox.Show("Invalid E-mail address format-'" & address & "'", ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                End If
                                Return isValid
                            Else
                                'check that the second part contains at least one (.) dot
                                If partIndex = 1 Then
                                    If mailPart.Contains(".") Then
                                        chrs1 = New Char() {"."c}
                                        domainParts = mailPart.Split(chrs1)

                                        ' Only the first two dot-separated pieces are checked, so
                                        ' "x.y." passes and "x..y" fails. isValid becomes True
                                        ' only here, once a domain has passed.
                                        If domainParts(0).ToString = "" Or domainParts(1).ToString = "" Then
                                            isValid = False
                                            If showMessage Then
                                                MessageBox.Show("Invalid E-mail address format-'" & address & "'", ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                            End If
                                            Return isValid
                                        End If
                                        isValid = True
                                    Else
                                        isValid = False
                                        If showMessage Then
                                            MessageBox.Show("Invalid E-mail address format-'" & address & "'", ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                        End If
                                        Return isValid
                                    End If
                                End If
                            End If
                            partIndex = partIndex + 1
                        Next
                    Else
                        isValid = False
                        If showMessage Then
                            MessageBox.Show("Invalid E-mail address format-'" & address & "'", ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If
                        Return isValid
                    End If
                Else
                    isValid = False
                    If showMessage Then
                        MessageBox.Show("Invalid E-mail address format-'" & address & "'", ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                    Return isValid
                End If
            Next
            Return isValid
        End Function

        'to resolve the users entered in the e-mail settings dialog
        Public Function RetrieveActiveDirectoryUsers2(ByVal enteredNames As String, Optional ByVal showframe As Boolean = True) As String

            ' Resolves each semicolon-separated entry against Active Directory through the ADSI
            ' OLE DB provider, using a prefix match on mail for entries containing "@" and on Name
            ' otherwise. An exact Name match keeps the entry as typed. One row gives its Name, and
            ' zero or several rows open CheckNamesDialog. The results are joined with semicolons
            ' and no trailing one, and any exception returns "". showframe is not read.
            Dim adapter As OleDbDataAdapter
            Dim conct As OleDbConnection = Nothing
            Dim connectionString As String
            Dim split1 As Char = ";"c
            Dim eds As DataSet
            Dim DataTbl As DataTable
            Dim rootDse As Object
            Dim query As String
            Dim ldapRoot As String
            Dim resolvedNames As String = ""
            connectionString = ""
            ldapRoot = ""
            Dim matchList As String = ""
            Dim namesDialog As CheckNamesDialog
            Try

                connectionString = "Provider=ADsDSOObject;Data Source=Active Directory Provider"
                conct = New OleDbConnection(connectionString)
                conct.Open()
                ' GetObject binds late to the RootDSE of the current domain. The forest root
                ' naming context read from it becomes the LDAP search base for every entry.
                rootDse = GetObject("LDAP://RootDSE")

                ldapRoot = rootDse.Get("RootDomainNamingContext")

                ldapRoot = "LDAP://" & ldapRoot

                If Not String.IsNullOrEmpty(enteredNames) Then

                    For Each enteredName As String In enteredNames.Split(split1)

                        Dim resolvedName As String = ""
                        Dim mailAddress As String = ""
                        Dim noExactMatch As Boolean = True

                        If Not String.IsNullOrEmpty(enteredName) Then

                            If enteredName.Contains("@") Then
                                ' Single quotes are doubled to keep the query text valid. The
                                ' appended * makes this a prefix match, so "ann" also matches
                                ' "annette".
                                query = "Select Name,mail from '" & ldapRoot & "' where objectcategory ='user' and objectclass='user' and mail='" & enteredName.Replace("'", "''") & "*'"
                            Else
                                query = "Select Name,mail from '" & ldapRoot & "' where objectcategory ='user' and objectclass='user' and Name='" & enteredName.Replace("'", "''") & "*'"
                            End If
                            adapter = New OleDbDataAdapter(query, conct)
                            eds = New DataSet
                            adapter.Fill(eds, "ADUsers")
                            ' DataAdapter.Fill opens a closed connection and closes it again
                            ' afterwards, so closing here does not stop the later entries from
                            ' running their queries.
                            conct.Close()

                            DataTbl = eds.Tables("ADUsers")

                            ' With exactly one row, resolvedName is taken from the Name column
                            ' only when the first column is non-empty. Otherwise it stays "", and
                            ' that empty entry is still appended below.
                            If DataTbl.Rows.Count > 0 And DataTbl.Rows.Count < 2 Then
                                For Each drw As DataRow In DataTbl.Rows
                                    mailAddress = drw(0).ToString()
                                    If Not String.IsNullOrEmpty(mailAddress) Then
                                        'only one mail address for the given user
                                        resolvedName = drw("Name")
                                    End If
                                Next

                            ElseIf DataTbl.Rows.Count >= 2 Then
                                'More than one user matches
                                resolvedName = DataTbl.Rows(0)("Name") & " [" & DataTbl.Rows(0)(0) & "]"

                                ' The scan stops at the first row whose Name equals the entry
                                ' exactly and marks an exact match. Rows before it are collected
                                ' into matchList as "Name [value];" for the dialog.
                                For Each drw As DataRow In DataTbl.Rows

                                    mailAddress = drw(0).ToString()
                                    If drw("Name").ToString = enteredName Then
                                        noExactMatch = False
                                        Exit For
                                    End If
                                    If Not String.IsNullOrEmpty(mailAddress) Then
                                        'collect all the matches separated with (;)
                                        matchList = matchList & drw("Name") & " [" & drw(0) & "];"
                                    End If
                                Next
                                If matchList.EndsWith(";") Then
                                    matchList.Remove(matchList.Length - 1, 1)
                                End If

                            Else
                                'No user available. Keep the entered value
                                resolvedName = enteredName
                            End If

                            If noExactMatch = True Then

                                ' The dialog is shown for zero or several rows without an exact
                                ' match. A single row skips it and appends resolvedName directly.
                                If DataTbl.Rows.Count >= 2 Or DataTbl.Rows.Count = 0 Then

                                    'let the user pick the intended account
                                    namesDialog = New CheckNamesDialog(matchList, enteredName)
                                    namesDialog.ShowDialog()
                                    If namesDialog.DialogResult = System.Windows.Forms.DialogResult.OK Then
                                        ' OK with a changed selection appends the chosen name. OK
                                        ' without one drops the entry and sets HasSkippedUsers.
                                        ' Cancel keeps the entry exactly as typed.
                                        If namesDialog._changeSelected Then
                                            resolvedName = namesDialog._selectedName
                                            resolvedNames = resolvedNames + resolvedName + ";"
                                        Else
                                            resolvedNames = resolvedNames
                                            HasSkippedUsers = True
                                        End If
                                        namesDialog._selectedName = ""
                                        matchList = ""
                                        namesDialog.Dispose()
                                        namesDialog = Nothing

                                    Else
                                        resolvedName = enteredName
                                        resolvedNames = resolvedNames + resolvedName + ";"
                                        matchList = ""
                                        namesDialog.Dispose()
                                    End If
                                Else
                                    resolvedNames = resolvedNames + resolvedName + ";"

                                End If
                            Else
                                matchList = ""
                                resolvedName = enteredName

                                resolvedNames = resolvedNames + resolvedName + ";"

                            End If
                            eds = Nothing
                            DataTbl = Nothing
                        End If
                    Next
                    ' The trailing separator is removed, so "Ann;Bob;" becomes "Ann;Bob". An input
                    ' of only empty entries returns "".
                    If Not String.IsNullOrEmpty(resolvedNames) Then
                        If resolvedNames.EndsWith(";") Then
                            resolvedNames = resolvedNames.Remove(resolvedNames.Length - 1, 1)
                        End If
                    End If
                End If

            Catch ex As Exception
                resolvedNames = ""
                ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "RetrieveActiveDirectoryUsers()", ex.Message)

            Finally
                If conct IsNot Nothing Then conct.Dispose()
            End Try

            Return resolvedNames

        End Function

        'To retrieve the e-mail addresses of the given accounts
        Public Function GetMailAddresses(ByVal accountNames As String) As String
            ' Maps each semicolon-separated account name or address to the first column of the
            ' first row from a prefix search, and falls back to the entry itself when nothing is
            ' found. Each result is followed by ";". Unlike RetrieveActiveDirectoryUsers2, no
            ' dialog is shown and the trailing semicolon is kept. A Nothing input throws inside
            ' the Try and returns "".
            Dim adapter As OleDbDataAdapter
            Dim conct As OleDbConnection = Nothing
            Dim connectionString, emailadrs As String
            Dim split1 As Char = ";"c
            Dim childeds As DataSet
            Dim DataTbl As DataTable
            Dim rootDse As Object
            Dim row As DataRow
            Dim query, ldapRoot As String
            Dim mailAddresses As String = ""
            connectionString = ""
            query = ""
            childeds = New DataSet()
            row = Nothing
            ldapRoot = ""
            emailadrs = ""
            Try

                connectionString = "Provider=ADsDSOObject;Data Source=Active Directory Provider"
                conct = New OleDbConnection(connectionString)
                conct.Open()
                rootDse = GetObject("LDAP://RootDSE")

                ldapRoot = rootDse.Get("RootDomainNamingContext")
                ldapRoot = "LDAP://" & ldapRoot


                ' Empty entries, such as the middle of "a;;b", are skipped, and no separator is
                ' added for them.
                For Each accid As String In accountNames.Split(split1)

                    If Not String.IsNullOrEmpty(accid) Then

                        If accid.Contains("@") Then
                            query = "Select mail from '" & ldapRoot & "' where objectcategory ='user' and objectclass='user' and mail='" & accid.Replace("'", "''") & "*'"
                        Else
                            query = "Select mail from '" & ldapRoot & "' where objectcategory ='user' and objectclass='user' and Name='" & accid.Replace("'", "''") & "*'"
                        End If

                        adapter = New OleDbDataAdapter(query, conct)
                        childeds = New DataSet
                        adapter.Fill(childeds, "ADUsers")
                        conct.Close()

                        DataTbl = childeds.Tables("ADUsers")
                        If Not DataTbl Is Nothing Then
                            If DataTbl.Rows.Count > 0 Then
                                row = DataTbl.Rows(0)
                                emailadrs = row(0).ToString()
                            End If
                        End If

                        If String.IsNullOrEmpty(emailadrs) Then
                            mailAddresses = mailAddresses + accid + ";"
                        Else
                            'email exists for account
                            mailAddresses = mailAddresses + emailadrs + ";"
                        End If
                        ' emailadrs is reset for each entry so a miss does not reuse the address
                        ' found for the previous entry.
                        emailadrs = ""
                    End If

                    childeds = Nothing
                    DataTbl = Nothing

                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "GetMailAddress()", ex.Message)
                mailAddresses = ""

            Finally
                If conct IsNot Nothing Then conct.Dispose()
            End Try


            Return mailAddresses

        End Function

        'to get the application data path
        Public Function GetAppDataPath() As String
            ' Returns the data folder. When the product configuration file exists, the stored path
            ' is used, with ProductId appended unless the path already ends with it (ignoring
            ' case). Otherwise the common application data folder plus ProductId is used. Any
            ' exception falls back to My Documents plus ProductId. So a stored D:\Data gives
            ' D:\Data\<ProductId>.
            Dim appDataFolder As String = String.Empty
            Dim errordecription As String = String.Empty
            Try

                'To get common application folder in UAC system
                If File.Exists(ConfigurationFilePath) Then
                    ' Deserialize reloads ProductConfig from the file on every call, so a path
                    ' written by OnAppDataFolderChange is seen here right away.
                    ConfigurationManager.Deserialize()
                    If ConfigurationManager.ProductConfig.CommonAppDataPath.EndsWith(ProductId, System.StringComparison.InvariantCultureIgnoreCase) Then
                        appDataFolder = ConfigurationManager.ProductConfig.CommonAppDataPath
                    Else
                        appDataFolder = Path.Combine(ConfigurationManager.ProductConfig.CommonAppDataPath, ProductId)
                    End If
                Else
                    'To get the application data folder in non UAC system
                    Dim folderId As Integer
                    ' The buffer is sized above the 260-character path limit that SHGetFolderPath
                    ' expects of its output buffer. The returned status is not checked, so a
                    ' failed call gives ProductId under an empty folder.
                    Dim folderpath As StringBuilder = New StringBuilder(300)
                    'CSIDL_COMMON_APPDATA
                    folderId = &H2E

                    SHGetFolderPath(IntPtr.Zero, folderId, IntPtr.Zero, 0, folderpath)
                    appDataFolder = Path.Combine(folderpath.ToString, ProductId)
                End If


            Catch ex As Exception
                errordecription = ex.Message
                appDataFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), ProductId)
            End Try

            Return appDataFolder

        End Function

        'to get the common application folder for logs and settings
        Public Function RefreshAppDataPath(ByRef logappfolderpath As String) As String
            ' Recomputes all three paths and then hands the new AppDataPath back through both the
            ' ByRef argument and the return value.
            LoadAppDataFolderPaths()
            logappfolderpath = AppDataPath
            Return logappfolderpath
        End Function

        'sets the folder paths depending on whether UAC is enabled or not
        Public Sub LoadAppDataFolderPaths()

            ' The configuration paths are recomputed before AppDataPath because GetAppDataPath
            ' checks whether ConfigurationFilePath exists to choose its source.
            CommonAppDataDirectory = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera\ARKSP2007")
            ConfigurationFilePath = Path.Combine(CommonAppDataDirectory, "ARKSP2007Configuration.xml")

            AppDataPath = GetAppDataPath()

        End Sub

        ''' <summary>
        ''' Callback passed to the about dialog. It saves the new folder to the product
        ''' configuration, reloads AppDataPath, creates the folder and makes it the current
        ''' directory, then offers to copy or move the old contents. At the end it points the error
        ''' log at the new Log folder. Any exception is shown in a message box and logged.
        ''' </summary>
        Private Sub OnAppDataFolderChange(ByVal oldfp As String, ByVal newfp As String)
            Dim newDir As DirectoryInfo
            Dim oldDir As DirectoryInfo
            Dim copyForm As App.SettingsCopy.CopyMoveConfirmationForm
            Dim willdeletecurdir As Boolean
            Try
                'write the new folder path to the common configuration
                ConfigurationManager.ProductConfig.CommonAppDataPath = newfp
                ConfigurationManager.Serialize()

                'To load the new app folder path value to variables
                LoadAppDataFolderPaths()

                'To create the new folder if it does not exist
                If Not Directory.Exists(AppDataPath) Then
                    Directory.CreateDirectory(AppDataPath)
                End If

                ' After this, relative paths in the process resolve against the new data folder.
                ' _appPaths, built earlier by InitializeAppInfo, keeps its old values.
                Environment.CurrentDirectory = AppDataPath

                newDir = New DirectoryInfo(AppDataPath)
                oldDir = New DirectoryInfo(oldfp)

                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "OnAppDataFolderChange", "Old", oldDir.FullName)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "OnAppDataFolderChange", "New", newDir.FullName)

                'only if the user selects a different folder the data is moved or copied
                If String.Compare(oldDir.FullName, newDir.FullName, System.StringComparison.InvariantCultureIgnoreCase) <> 0 AndAlso oldfp.EndsWith("\" & ProductId, System.StringComparison.InvariantCultureIgnoreCase) Then

                    ' While a scheduler-side process is running, only a copy is offered: Yes
                    ' copies, and No leaves both folders as they are.
                    If IsTaskProcessRunning() Then

                        If MessageBox.Show("ARKSP is currently running. You will be able to copy all contents that are available upto this instance. Do you wish to proceed?" & vbCrLf & vbCrLf & _
                                           "Note: You can manually copy all application settings and data later from the old folder location to the new folder location.", _
                                           "Copy data", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                            _previousAppDataPath = oldDir.FullName

                            'Copy all existing files and folders to the new folder
                            CopyDirectoryRecursively(oldDir, newDir, False)
                        End If
                    Else
                        copyForm = New App.SettingsCopy.CopyMoveConfirmationForm()
                        If copyForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            'Move means delete the existing files once they are copied
                            willdeletecurdir = copyForm.Choice = App.SettingsCopy.CopyMoveChoice.Move
                            _previousAppDataPath = oldDir.FullName

                            'Copy all existing files and folders to the new folder
                            CopyDirectoryRecursively(oldDir, newDir, willdeletecurdir)
                        Else
                            Directory.CreateDirectory(AppDataPath & "\ARKSPSettings")
                        End If
                    End If

                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "OnAppDataFolderChange", "Move or Copy operation not triggered")
                End If

                'To update the log file location of the ErrorLog object
                _errorLog.ErrorLogPath = AppDataPath + "\Log"

            Catch ex As Exception
                MessageBox.Show("The following error has occurred on changing Application Data Folder: " & vbCrLf & vbCrLf + ex.Message, ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "OnAppDataFolderChange", ex.Message)
            End Try
        End Sub


        Private Sub OnLicenseActivated(ByVal state As EvaluationManager.LicenseChangeState)
            Try
                ' The component's change state is cast straight to LicenseStatus, so the numbers
                ' have to line up. Only the two trial states and DocumentLimitReached are logged,
                ' and _productInfo is refreshed later by ShowAboutDialog2.
                Dim licenseState As LicenseStatus = CType(state, LicenseStatus)

                If licenseState = LicenseStatus.TrialByDays Or licenseState = LicenseStatus.TrialByDocuments Or licenseState = LicenseStatus.DocumentLimitReached Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "OnLicenseActivated", "New document limit was set")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "OnLicenseActivated", ex.Message)
            End Try
        End Sub

        'to copy the folders and files from the source to the destination directory
        'withmoveing - decides whether the files are copied or moved
        Private Sub CopyDirectoryRecursively(ByVal sourcedirr As DirectoryInfo, ByVal newdest As DirectoryInfo, Optional ByVal withmoveing As Boolean = False)
            ' Each file's copy or move error is logged and skipped. FileInfo.CopyTo and MoveTo
            ' throw when the target already exists, so files already in the destination are left
            ' unchanged and their source copies stay in place.
            Try
                If withmoveing Then
                    For Each sourceFile As FileInfo In sourcedirr.GetFiles()
                        Try
                            'To move a file to the new location
                            sourceFile.MoveTo(Path.Combine(newdest.FullName, sourceFile.Name))

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CopyDirectoryRecursively", "MoveFiles", sourceFile.FullName, newdest.FullName, ex.Message)
                        End Try
                    Next

                Else

                    'To copy a file to the new location
                    For Each sourceFile As FileInfo In sourcedirr.GetFiles()
                        Try
                            sourceFile.CopyTo(Path.Combine(newdest.FullName, sourceFile.Name))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CopyDirectoryRecursively", "CopyFiles", sourceFile.FullName, newdest.FullName, ex.Message)
                        End Try
                    Next

                End If


                'To copy the sub folders of the current folder recursively
                For Each subDir As DirectoryInfo In sourcedirr.GetDirectories()
                    Try
                        ' CreateSubdirectory returns the existing folder when it is already there,
                        ' so merging into a partly filled destination works. The recursion carries
                        ' the move flag down to every level.
                        CopyDirectoryRecursively(subDir, newdest.CreateSubdirectory(subDir.Name), withmoveing)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CopyDirectoryRecursively", "Recursive", subDir.FullName, newdest.FullName)
                    End Try

                Next

                ' After a move, a source folder is deleted only when it is empty. Child folders
                ' are handled first by the recursion, so a fully moved tree is removed from the
                ' bottom up, and any file that failed to move keeps its folders.
                If withmoveing Then
                    'Delete the empty directories (No sub folder and no files)
                    Try
                        Dim subDirectories As String() = Directory.GetDirectories(sourcedirr.FullName)
                        If subDirectories.Length = 0 Then
                            Dim remainingFiles As String() = Directory.GetFiles(sourcedirr.FullName)
                            If remainingFiles.Length = 0 Then
                                'This is an empty directory, because it has no sub folders and files.
                                sourcedirr.Delete()

                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CopyDirectoryRecursively", "Delete empty directory", sourcedirr.FullName, "The directory still contains some files")
                            End If
                        Else
                            'No need to delete this directory.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CopyDirectoryRecursively", "Delete empty directory", sourcedirr.FullName, "The directory still contains some sub-directories")
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CopyDirectoryRecursively", "Delete empty directory", sourcedirr.FullName, newdest.FullName, ex.Message)
                    End Try
                End If

            Catch ex As Exception
                MessageBox.Show("Unable to copy existing settings to the new location due to the following error" & vbCrLf & vbCrLf & ex.Message, ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CopyDirectoryRecursively", sourcedirr.FullName, newdest.FullName, ex.Message)
            End Try
        End Sub

        'to check if an instance of the ARKSP scheduler is currently running
        Public Function IsTaskProcessRunning() As Boolean
            ' Returns True when either scheduler-side process name is found. Any error while
            ' listing processes also counts as running, which makes OnAppDataFolderChange choose
            ' the copy-only path.
            Dim procs() As System.Diagnostics.Process
            Dim isRunning As Boolean = False
            procs = Nothing
            Try
                'to check if the task cleaner is running
                procs = System.Diagnostics.Process.GetProcessesByName("ARKSPTaskCleaner")
                If procs IsNot Nothing AndAlso procs.Length > 0 Then
                    isRunning = True
                    Return isRunning
                End If

                'to check if the task runner is running
                procs = Nothing
                procs = System.Diagnostics.Process.GetProcessesByName("ARKSPTaskRunner")
                If procs IsNot Nothing AndAlso procs.Length > 0 Then
                    isRunning = True
                End If

            Catch ex As InvalidOperationException
                isRunning = True
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "EnsureApplicationInstanceRunning", ex.Message)

            Catch ex As Exception
                isRunning = True
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "EnsureApplicationInstanceRunning", ex.Message)

            End Try
            Return isRunning
        End Function


        Public Sub ShowAboutDialog2(ByVal frm As System.Windows.Forms.Form, ByVal logo As Bitmap, Optional ByVal nmslf As Boolean = False)

            Dim evaluation As EvaluationManager = Nothing
            Try
                evaluation = New EvaluationManager()

                If Not evaluation Is Nothing Then
                    evaluation.SetEvaluationFolderPath(CommonAppDataDirectory)
                    evaluation.InitializeEvaluation(_productInfo.ProductFullName)
                    evaluation.SetProductCode(_productInfo.ProductTitle)
                    evaluation.SetProductVersion(_productInfo.ProductVersion)
                    evaluation.SetVendorCopyright(_productInfo.Copyright)
                    evaluation.SetProductDisplayName(_productInfo.DisplayName, False)

                    ' The two handler fields are passed in, so a folder change or activation
                    ' during the dialog runs OnAppDataFolderChange or OnLicenseActivated. Once the
                    ' dialog returns, CheckEvaluationLicense refreshes _productInfo for the rest
                    ' of the session.
                    evaluation.ShowAboutDialog(frm, nmslf, logo, EvaluationFilePath, CommonAppDataDirectory, AppDataPath, ProductId, nmslf, _appDataFolderChangeHandler, _licenseActivatedHandler)

                    'Validation
                    CheckEvaluationLicense(False)
                    evaluation = Nothing
                Else
                    MessageBox.Show("Unable to create evaluation component", ProductInfo.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "ShowAboutDialog()", ex.Message)
                MessageBox.Show("Unable to create evaluation component", ProductInfo.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' With datasource Nothing, nothing is assigned to the function. It then returns its
        ''' default 0, which is MailResult.Cancelled. A logged exception gives MailResult.Error.
        ''' </summary>
        Public Function SendReportEmail(ByVal scheduleMode As Boolean, ByVal errorLogFile As String, ByVal sepdats As Boolean, ByVal maxrowlimits As Integer, ByVal serverName As String, ByVal report_category As String, ByVal reportName As String, ByVal reportTitle As String, ByVal scp As String, ByVal reportUrl As String, ByVal criteria As String, ByVal listTemplate As String, ByVal reportType As String, ByVal days As Integer, ByVal sd As Date, ByVal ed As Date, ByVal datasource As DataTable, ByVal emailSubject As String, ByVal emailBody As String, ByVal toAddress As String, ByVal cc As String, ByVal bcc As String, ByVal zipfile1 As String, ByVal exportFolder As String, ByVal attachfile As Boolean) As MailResult

            ' The reportMailer variable is local to this call, and the Finally only drops the
            ' reference. The mailer's result is converted to MailResult on assignment.
            Dim reportMailer As Pelvera.DirectoryServices.Mailer = Nothing
            Try

                If datasource IsNot Nothing Then

                    reportMailer = New Pelvera.DirectoryServices.Mailer("Pelvera's Admin Report Kit for SharePoint 2007", "ARKSP", VersionNumber, reportTitle, exportFolder, errorLogFile, sepdats, maxrowlimits, emailSubject, emailBody)

                    ' The headers are added in a fixed order: server, category, name, scope and
                    ' URL always appear, while criteria and list template appear only when
                    ' non-empty.
                    reportMailer.AddReportHeader("Server Name", serverName)
                    reportMailer.AddReportHeader("Report Category", report_category)
                    reportMailer.AddReportHeader("Report Name", reportName)
                    reportMailer.AddReportHeader("Scope", scp)
                    reportMailer.AddReportHeader("URL", reportUrl)

                    If criteria <> "" Then
                        reportMailer.AddReportHeader("Criteria", criteria)
                    End If
                    If listTemplate <> "" Then
                        reportMailer.AddReportHeader("List Template", listTemplate)
                    End If
                    If ReportHelpers.IsAuditStyleReport(reportType) Then
                        If days > 0 Then
                            ' A days value above zero gives a rolling window, e.g. 7 gives "Last 7
                            ' days". Otherwise the fixed sd to ed range is shown, dates only.
                            reportMailer.AddReportHeader("Date range", "Last " & days & " days")
                        Else
                            reportMailer.AddReportHeader("Date range", "Between " & sd.Date & " and " & ed.Date)
                        End If
                        If ReportHelpers.IsActivityReport(reportType) Then
                            ' DataAvailableSince is the module-level field, so it has to be set
                            ' before sending or the header shows the default date.
                            reportMailer.AddReportHeader("Data available since", CStr(DataAvailableSince))
                        End If
                    End If
                    'To find the number of records
                    Dim recordCount As Integer = 0
                    recordCount = datasource.Rows.Count
                    ' The record count header is added only when there are rows. With sepdats it
                    ' is capped at 100, so 250 rows show 100.
                    If recordCount > 0 Then
                        If sepdats Then
                            If recordCount > 100 Then recordCount = 100
                        End If
                        reportMailer.AddReportHeader("Number of records", CStr(recordCount))
                    End If
                    ' In schedule mode the mailer sends to the given recipients without user
                    ' interaction. Otherwise it opens its dialog with the data and returns the
                    ' user's outcome.
                    If scheduleMode Then
                        SendReportEmail = reportMailer.SendMailInScheduleMode(datasource, toAddress, cc, bcc, zipfile1, attachfile)
                    Else
                        SendReportEmail = reportMailer.ShowEmailDialog(datasource)
                    End If

                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "SendEmailUsingMailer()", ex.Message)
                SendReportEmail = MailResult.Error
            Finally
                If Not reportMailer Is Nothing Then
                    reportMailer = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Same return rule as SendReportEmail. Empty lines of user_report_properties are
        ''' skipped; every other line must hold "Header: value". A line without ": " makes
        ''' parts(1) fail and no mail is produced.
        ''' </summary>
        Public Function SendReportEmailWithTemplate(ByVal scheduleMode As Boolean, ByVal errorLogFile As String, ByVal sepdats As Boolean, ByVal maxrowlimits As Integer, ByVal serverName As String, ByVal report_category As String, ByVal reportName As String, ByVal reportTitle As String, ByVal scp As String, ByVal reportUrl As String, ByVal criteria As String, ByVal listTemplate As String, ByVal reportType As String, ByVal days As Integer, ByVal sd As Date, ByVal ed As Date, ByVal datasource As DataTable, ByVal emailSubject As String, ByVal emailBody As String, ByVal toAddress As String, ByVal cc As String, ByVal bcc As String, ByVal zipfile1 As String, ByVal exportFolder As String, ByVal attachfile As Boolean, ByVal user_report_properties As String) As MailResult

            Dim reportMailer As Pelvera.DirectoryServices.Mailer = Nothing
            Try
                If datasource IsNot Nothing Then

                    reportMailer = New Pelvera.DirectoryServices.Mailer("Pelvera's Admin Report Kit for SharePoint 2007", "ARKSP", VersionNumber, reportTitle, exportFolder, errorLogFile, sepdats, maxrowlimits, emailSubject, emailBody)
                    Dim criteriaText, availableSince, dateRange, listTemplateText As String
                    criteriaText = ""
                    listTemplateText = ""
                    dateRange = ""
                    availableSince = ""

                    'Number of records shown in the mail is limited to 100 when sent as attachment
                    Dim recordCount As Integer = 0
                    ' The count is capped at 100 with sepdats the same way as in SendReportEmail.
                    ' Here it is always available to the template, so zero rows give "0".
                    recordCount = datasource.Rows.Count

                    If recordCount > 0 Then
                        If sepdats Then
                            If recordCount > 100 Then recordCount = 100
                        End If
                    End If

                    ' Blank criteria, list template, date range and availability values become
                    ' "Not applicable", so a template placeholder never ends up as an empty
                    ' string.
                    If criteria <> "" Then
                        criteriaText = criteria
                    Else
                        criteriaText = "Not applicable"
                    End If
                    If listTemplate <> "" Then
                        listTemplateText = listTemplate
                    Else
                        listTemplateText = "Not applicable"
                    End If
                    If ReportHelpers.IsAuditStyleReport(reportType) Then
                        If days > 0 Then
                            dateRange = "Last " & days & " days"
                        Else
                            dateRange = "Between " & sd.Date & " and " & ed.Date
                        End If
                        If ReportHelpers.IsActivityReport(reportType) Then
                            availableSince = DataAvailableSince.ToString
                        Else
                            availableSince = "Not applicable"
                        End If
                    Else
                        dateRange = "Not applicable"
                        availableSince = "Not applicable"
                    End If

                    'report properties as given by the user, placeholders are replaced with the report values
                    If user_report_properties <> "" Then
                        ' The text is split on carriage returns only. In CRLF text, each line then
                        ' starts with a line feed that Trim removes. Text separated by line feeds
                        ' alone stays one line and becomes one header.
                        Dim propertyLines() As String = user_report_properties.Split(ControlChars.Cr)
                        For lineIndex As Integer = 0 To propertyLines.Length - 1
                            propertyLines(lineIndex) = propertyLines(lineIndex).Trim
                            If propertyLines(lineIndex) = "" Then Continue For
                            ' All text after the first ": " is the value: "Note: a: b" gives header
                            ' "Note" and value "a: b". A line such as "Site: <URL> (<Scope>)" gets
                            ' both placeholders replaced.
                            Dim parts() As String = propertyLines(lineIndex).Split(New String() {": "}, 2, StringSplitOptions.None)
                            Dim headerName As String = parts(0).ToString()
                            Dim headerValue As String = parts(1).ToString()
                            ' The placeholders are replaced in this order. A report name that
                            ' itself contains, for example, "<Scope>" has that text replaced by
                            ' the scope value in the next step.
                            headerValue = headerValue.Replace("<Report Name>", reportName)
                            headerValue = headerValue.Replace("<URL>", reportUrl)
                            headerValue = headerValue.Replace("<Scope>", scp)
                            headerValue = headerValue.Replace("<Report Category>", report_category)
                            headerValue = headerValue.Replace("<Number of records>", recordCount.ToString)
                            headerValue = headerValue.Replace("<Criteria>", criteriaText)
                            headerValue = headerValue.Replace("<List Template>", listTemplateText)
                            headerValue = headerValue.Replace("<Date range>", dateRange)
                            headerValue = headerValue.Replace("<Data available since>", availableSince)
                            reportMailer.AddReportHeader(headerName.ToString(), headerValue)
                        Next
                    End If

                    ' The send step is the same as in SendReportEmail. Only the headers differ,
                    ' and they come entirely from the user's template.
                    If scheduleMode Then
                        SendReportEmailWithTemplate = reportMailer.SendMailInScheduleMode(datasource, toAddress, cc, bcc, zipfile1, attachfile)
                    Else
                        SendReportEmailWithTemplate = reportMailer.ShowEmailDialog(datasource)
                    End If
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "SendEmailUsingMailer()", ex.Message)
                SendReportEmailWithTemplate = MailResult.Error
            Finally
                If Not reportMailer Is Nothing Then
                    reportMailer = Nothing
                End If
            End Try
        End Function

    End Module

End Namespace
