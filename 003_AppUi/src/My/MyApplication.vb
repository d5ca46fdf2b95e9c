' Prepares each launch of the application. At startup it fills the shared RuntimeConfig paths,
' reads a task name and a run-now flag from the command line into ScheduleJobs, and stamps the run
' with a start time and a task ID. It then either stops on an expired evaluation or marks the
' scheduler busy, and finally installs a process-wide server certificate check. Shutdown clears
' the busy flag, so the two handlers bracket one run. Paths must be set before the log file is
' created, and the run ID must exist before the task ID is built.
Imports System.IO
Imports System.Net
Imports Pelvera.Office.Application.Logging

Namespace My
  Partial Friend Class MyApplication
    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
      Try
        Dim tempTaskFile As String

        Dim ARKSPPathKey As String

        tempTaskFile = ""

        ARKSPPathKey = ""

        ' The install folder is the executable's folder, while user data goes under the
        ' machine-wide common application data folder, so every user shares one configuration
        ' file.
        RuntimeConfig.g_ARKSPPath = System.Windows.Forms.Application.StartupPath

        RuntimeConfig.g_ARKSPUserDataPath = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelvera\ARKSP2007")

        'Config xml file path
        RuntimeConfig.g_ARKSPConfigFilePath = Path.Combine(RuntimeConfig.g_ARKSPUserDataPath, "ARKSP2007Configuration.xml")

        'Set task folder path
        RuntimeConfig.g_ARKSPTaskFolderPath = RuntimeConfig.ReturnTaskFolder()

        'Cancel command prompt execution
        If Not String.IsNullOrEmpty(ARKSPPathKey) Then
          e.Cancel = True
          Return
        End If

        ' The log folder sits under the task folder, so ReturnTaskFolder must have run first.
        ScheduleJobs.CreateErrorLogFile2(RuntimeConfig.g_ARKSPTaskFolderPath & "\Log")

        'Get the running task name
        Try
          ' Argument 0 is the executable path, so the task name is argument 1 and the run-now flag
          ' is argument 2.
          If Environment.GetCommandLineArgs().Length > 1 Then 'Checks if parameters were passed in the command prompt
            If Environment.GetCommandLineArgs()(1).Length > 0 Then 'Checks for length of running task name
              ScheduleJobs.TaskName = Environment.GetCommandLineArgs()(1).ToString() 'Parse the task name
            Else
              ErrorLog.ActiveErrorLogWriter.WriteToLog("Power Reports - Application Events", "MyApplication_Startup()" & "Command line argument(1) is empty", "Schedule exit due to some problem in reading task name")
            End If

            If Environment.GetCommandLineArgs().Length > 2 Then 'Checks if parameters were passed in the command prompt
              If Environment.GetCommandLineArgs()(2).Length > 0 Then
                ' Only the literal "0" means a scheduled run. Any other non-empty value, such as
                ' "1" or "yes", selects run-now, and a missing or empty argument defaults to
                ' scheduled.
                If Environment.GetCommandLineArgs()(2).ToString() = "0" Then
                  ScheduleJobs.IsRunNow = False
                Else
                  ScheduleJobs.IsRunNow = True
                End If
              Else
                ScheduleJobs.IsRunNow = False
              End If
            Else
              ScheduleJobs.IsRunNow = False
            End If
          Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Power Reports - Application Events", "MyApplication_Startup()" & "Command line argument length is 0", "Task parameters should not be empty. Unable to find any running task.")
          End If
        Catch ex As Exception
          ErrorLog.ActiveErrorLogWriter.WriteToLog("Power Reports - Application Events", "MyApplication_Startup()", "Task parameters should not be empty.Unable to find any running task")
          ' On a parsing failure the shutdown handler is called directly, which only clears
          ' IsBusy, and startup then carries on below.
          MyApplication_Shutdown(Me, New System.EventArgs)
        End Try

        'Set Execution start time
        ScheduleJobs.ServerRoot = Now.Day & "/" & Format(Now, "MMM") & "/" & Now.Year & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second
        ' The time is built as text from the day, abbreviated month name, year and unpadded hour,
        ' minute and second, then parsed back. This drops sub-second precision, and the parse
        ' relies on the current culture accepting that form.
        ScheduleJobs.RunStartTime = CType(ScheduleJobs.ServerRoot, DateTime)

        'Get Start time in the format of Year/Month/Date/Hour/min/sec
        ScheduleJobs.CurrentRunId = ScheduleJobs.RunStartTime.ToString("yyyyMMddhhmmss")

        'Check If the task is run by scheduler or manually
        If ScheduleJobs.IsRunNow = True Then
          'For executing task run now. It is different from scheduling
          ScheduleJobs.SiteUrl = RuntimeConfig.WorkFlowTaskPrefix & "-" & ScheduleJobs.TaskName & "-" & "RUNNOW-" & ScheduleJobs.CurrentRunId
        Else
          'The below task ID format is used for executing the tasks by schedule
          ScheduleJobs.SiteUrl = RuntimeConfig.WorkFlowTaskPrefix & "-" & ScheduleJobs.TaskName & "-" & ScheduleJobs.CurrentRunId
        End If

        'Log the task ID
        RuntimeConfig.WriteToLog(ScheduleJobs.SiteUrl, True)

        ' An invalid evaluation logs, shows the busy notice and calls the shutdown handler, but it
        ' does not cancel startup. A valid one finishes the scheduler UI and sets IsBusy, which
        ' Shutdown resets.
        If Not ScheduleJobs.IsEvaluationValid() Then
          'Trial version has expired
          ScheduleJobs.IsScheduledRun = ScheduleJobs.EvalPeriodExpired()

          ErrorLog.ActiveErrorLogWriter.WriteToLog("Power Reports - Application Events", "MyApplication_Startup()", "Evaluation period has expired. Please activate the product to proceed.")
          ScheduleJobs.ShowSchedulerBusy()
          MyApplication_Shutdown(Me, New System.EventArgs)

        Else
          ScheduleJobs.FinishSchedulerUi()
          ScheduleJobs.IsBusy = True
        End If
        ' This is set last, so it is installed only if nothing above threw. Any exception skips it
        ' and is only logged.
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf DoRemoteCertificateValidation

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Power Reports - Application Events", "MyApplication_Startup()", ex.Message)
      End Try
    End Sub



    ''' <summary>
    ''' Accepts a server certificate only when no SslPolicyErrors flag is set. A name mismatch,
    ''' chain error or missing certificate rejects the connection.
    ''' </summary>
    Private Function DoRemoteCertificateValidation(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal policyErrors As System.Net.Security.SslPolicyErrors) As Boolean
      Return policyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Runs on the Shutdown event and also when startup calls it directly, so IsBusy is reset
    ''' either way.
    ''' </summary>
    Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
      Try
      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Power Reports - Application Events", "MyApplication_Startup()", ex.Message)
      End Try
      ScheduleJobs.IsBusy = False
    End Sub
  End Class
End Namespace
