' Runs the uninstall wizard's application lifecycle through the Visual Basic application framework
' events. Startup points the working directory at the desktop, hooks UI-thread exceptions, and
' writes a banner. It then fills the shared data and configuration paths, builds the monthly error
' log under that data folder, and cancels startup if logging fails or ARKSP processes are running.
' Shutdown starts Windows Installer for the edition reported by ProductInfo, but only when the
' uninstall flag was raised during the run. The two exception handlers show a message box and then
' log through ErrorLog.ActiveErrorLogWriter when one exists.
Imports System.IO

Imports Pelvera.Office.Application.Logging
Imports [Shared]

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Set by InitializeErrorLog and cleared again at shutdown before the uninstaller is
        ''' launched.
        ''' </summary>
        Private errorLogWriter As IErrorLogWriter
        ''' <summary>
        ''' Read only by Startup_Shutdown and False by default, so the product is removed only if
        ''' other code sets it during the run.
        ''' </summary>
        Friend _uninstallRequested As Boolean = False

        ''' <summary>
        ''' Runs once as the application closes. Any failure to start MsiExec falls back to a
        ''' warning and then to opening the Control Panel programs applet, so the user still has a
        ''' way to remove the product.
        ''' </summary>
        Private Sub Startup_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            If Me._uninstallRequested = True Then
                Try
                    ' Drops this class's writer reference; the log line below goes through
                    ' ErrorLog.ActiveErrorLogWriter instead.
                    Me.errorLogWriter = Nothing

                    ' Each edition has its own product code string. An application type other than
                    ' these two launches nothing and shows no message.
                    If ProductInfo.ApplicationType = ProductInfo.AppType.ProductionVersion Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskCleaner.Shutdown", "Startup_Shutdown", "Starting MsiExec.exe /uninstall {F16A82F5-161D-4CA0-96AB-F5DD82E047D2} /qr")
                        ' Started without waiting, so the wizard can finish exiting while Windows
                        ' Installer removes the product with reduced UI (/qr).
                        Process.Start("MsiExec.exe", "/uninstall {F16A82F5-161D-4CA0-96AB-F5DD82E047D2} /qr")
                    ElseIf ProductInfo.ApplicationType = ProductInfo.AppType.EvaluationVersion Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskCleaner.Shutdown", "Startup_Shutdown", "Starting MsiExec.exe /uninstall {D8F69A8E-89D3-4EC2-985F-955FFAF1387A} /qr")
                        Process.Start("MsiExec.exe", "/uninstall {D8F69A8E-89D3-4EC2-985F-955FFAF1387A} /qr")
                    End If
                Catch ex As Exception
                    MessageBox.Show("Admin Report Kit for SharePoint 2007 Uninstall Wizard is unable to invoke Windows Installer program to remove ARKSP application" + vbCrLf + vbCrLf + ex.Message + "Please uninstall Admin Report Kit for SharePoint 2007 application manually using 'Add/Remove programs' applet available in the Control Panel", "Admin Report Kit for SharePoint 2007 Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    ' A failure to open the applet is ignored, because the user has already been
                    ' told to uninstall manually.
                    Try
                        Process.Start("control.exe", "appwiz.cpl")
                    Catch

                    End Try
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Any path that sets e.Cancel stops the application before its main form is shown.
        ''' </summary>
        Private Sub Startup_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' From here on, relative paths resolve against the user's desktop.
            System.Environment.CurrentDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)

            ' Routes exceptions raised on the Windows Forms UI thread to
            ' ARKSPApplication_ThreadException.
            AddHandler System.Windows.Forms.Application.ThreadException, New System.Threading.ThreadExceptionEventHandler(AddressOf ARKSPApplication_ThreadException)

            ' Disable the illegal cross-thread calls
            Control.CheckForIllegalCrossThreadCalls = False

            System.Windows.Forms.Application.EnableVisualStyles()

            ' Print the banner in the Logs directory
            Me.PrintBannerInErrorLogs()

            Dim errorMessage As String = ""
            ' The same CommonApplicationData\Pelvera\ARKSP2007 folder serves as the log root and
            ' the configuration folder.
            Dim appLogFolderPath As String = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera\ARKSP2007")

            ProductInfo.ApplicationConfigurationFilepath = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera\ARKSP2007")

            ProductInfo.ConfigurationFilepath = Path.Combine(ProductInfo.ApplicationConfigurationFilepath, "ARKSP2007Configuration.xml")
            ProductInfo.ProductVersion = ProductInfo.GetProductVersion()

            ' Must be set before InitializeErrorLog, which builds the log path from AppDataFolder.
            SharedState.AppDataFolder = appLogFolderPath
            SharedState.ConfigurationPath = AdminReport.AppCommon.GetAppDataPath()

            If Not String.IsNullOrEmpty(errorMessage) Then
                Dim vendorInfo As ProductInfo.VendorInformation = ProductInfo.GetVendorInformation()

                MessageBox.Show(vendorInfo.Name + " is unable to proceed." + vbCrLf + _
                                vbCrLf + _
                                "The following error occurred while retrieving application log folder path information:" + vbCrLf + _
                                errorMessage, ProductInfo.GetVendorInformation().Name, MessageBoxButtons.OK, MessageBoxIcon.Hand)

                e.Cancel = True
                Return
            End If

            ' Logging is set up before the process check, whose failure path writes through
            ' ErrorLog.ActiveErrorLogWriter.
            If Not InitializeErrorLog() Then
                e.Cancel = True
                Return
            End If

            ' A True result, including one caused by a failed process query, cancels startup.
            If IsApplicationRunning() Then
                MessageBox.Show("Admin Report Kit for SharePoint 2007 Uninstall Wizard is unable to proceed as ARKSP application is running currently. Close all ARKSP application instances and try again.", _
                                "Admin Report Kit for SharePoint 2007 Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
                Return

            End If

            Return
        End Sub

        ''' <summary>
        ''' Called before the error log writer is configured. If the executable's version
        ''' information can't be read, the banner is printed through the overload that takes no
        ''' version data.
        ''' </summary>
        Private Sub PrintBannerInErrorLogs()
            Dim versionInfo As FileVersionInfo = Nothing
            Try
                versionInfo = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
            Catch ex As Exception
                versionInfo = Nothing
            End Try

            If Not versionInfo Is Nothing Then
                ProductInfo.PrintBannerInErrorLogs(versionInfo)
            Else
                ProductInfo.PrintBannerInErrorLogs()
            End If
        End Sub

        ''' <summary>
        ''' Returns True once the writer is created and configured, and False if any step throws.
        ''' Despite its name, anErrorOccurred holds the success result.
        ''' </summary>
        Private Function InitializeErrorLog() As Boolean
            Dim anErrorOccurred As Boolean = False

            ' Create the error log writer and set its default path
            Try
                ' Monthly log files are written under SharedState.AppDataFolder\Log.
                Me.errorLogWriter = Pelvera.Office.Application.Logging.ErrorLog.CreateErrorLogWriter(LogFileType.MonthlyLog)

                Me.errorLogWriter.ProductName = ProductInfo.GetVendorInformation().Name
                Me.errorLogWriter.ProductLongName = ProductInfo.GetVendorInformation().LongName
                Me.errorLogWriter.ProductVersion = ProductInfo.GetVendorInformation().Version
                Me.errorLogWriter.GatewaySignalName = "ARKSP2007 Product Log Gateway"
                Me.errorLogWriter.EnableSignaling = True

                ' For example, CommonApplicationData\Pelvera\ARKSP2007\Log.
                Me.errorLogWriter.ErrorLogPath = Path.Combine(SharedState.AppDataFolder, "Log")

                anErrorOccurred = True
            Catch ex As Exception
                anErrorOccurred = False
            End Try

            Return (anErrorOccurred)
        End Function

        ''' <summary>
        ''' Looks for processes named "ARKSP" first and checks "ARKSPTaskRunner" only when none are
        ''' found. For example, zero ARKSP and one ARKSPTaskRunner process gives True. Any exception
        ''' also gives True, so the wizard stops whenever it can't confirm that both are closed.
        ''' </summary>
        Public Function IsApplicationRunning() As Boolean
            Dim anotherInstanceRunning As Boolean = False

            Dim previousApplicationInstances() As Process = Nothing

            Try
                ' Get all processes by specifying the process name
                previousApplicationInstances = Process.GetProcessesByName("ARKSP")

                If (Not previousApplicationInstances Is Nothing) AndAlso (previousApplicationInstances.Length > 0) Then
                    anotherInstanceRunning = True
                Else
                    previousApplicationInstances = Nothing

                    ' Get all processes by specifying the process name
                    previousApplicationInstances = Process.GetProcessesByName("ARKSPTaskRunner")

                    If (Not previousApplicationInstances Is Nothing) AndAlso (previousApplicationInstances.Length > 0) Then
                        anotherInstanceRunning = True
                    End If
                End If

                previousApplicationInstances = Nothing
            Catch ex As InvalidOperationException
                anotherInstanceRunning = True

                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Startup", "EnsureApplicationInstanceRunning", ex.Message)
            Catch ex As Exception
                anotherInstanceRunning = True

                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Startup", "EnsureApplicationInstanceRunning", ex.Message)
            End Try

            Return anotherInstanceRunning
        End Function

        ''' <summary>
        ''' Everything runs inside a Try with an empty Catch, so a failure while reporting is
        ''' dropped instead of raising a new exception from the handler.
        ''' </summary>
        Private Sub ARKSPApplication_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
            Try
                Dim ex As Exception = e.Exception

                MessageBox.Show("The following error occurred: " + vbCrLf + vbCrLf + ex.Message, "Admin Report Kit for SharePoint 2007 Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                ' Guards against a missing active writer, for example when the exception happens
                ' before logging is set up.
                If Not Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter Is Nothing Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Startup", "OnThreadException", ex)
                End If
            Catch exc As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Handles exceptions not caught elsewhere, showing and logging them the same way as
        ''' UI-thread exceptions. Errors in the handler itself are swallowed.
        ''' </summary>
        Private Sub Startup_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Try
                Dim ex As Exception = e.Exception

                MessageBox.Show("An unhandled exception occurred: " + vbCrLf + vbCrLf + ex.Message, "Admin Report Kit for SharePoint 2007 Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                If Not Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter Is Nothing Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Startup", "OnUnhandledException", ex)
                End If
            Catch exc As Exception

            End Try
        End Sub

    End Class
End Namespace
