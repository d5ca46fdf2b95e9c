' Builds, reloads and rewrites the XML schedule settings for a report task, kept under the
' application data folder in a folder named after the task. CreateScheduleTask makes fresh
' on-demand settings, can let the user edit them in CreateScheduleTaskForm, and saves them as
' ScheduleDetails.XML. RecreateWindowsTask2 reloads that file through DeSerializeTaskSettings,
' then either shows the same form or saves only a new password. Both paths set the shared runner
' path and parameter-check flag on ScheduleTaskSettings, and force the task parameter to the
' quoted task name plus a quoted zero. Errors are caught and logged, not passed to callers.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Security.Permissions

Imports Microsoft.Win32
Imports System.Windows.Forms


Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Schedule
Imports Pelvera.Office.Application.FileSystemManagement
Imports Pelvera.Office.Application.Data

Public Class ScheduleTaskManager
    Private m_TaskName As String = ""
    ''' <summary>
    ''' Carries the password from RecreateWindowsTask2 to DeSerializeTaskSettings; being Shared, it
    ''' is one value for all callers and keeps the last password given.
    ''' </summary>
    Private Shared m_Password As String = ""

    Public Sub New(ByVal taskName As String)
        m_TaskName = taskName
    End Sub

    ''' <summary>
    ''' Builds new on-demand settings for ReportName, optionally shows the settings dialog, then
    ''' writes them to the path from GetScheduleDetailsFilePath.
    ''' </summary>
    Public Shared Sub CreateScheduleTask(ByVal ReportName As String, Optional ByVal showSettingsDialog As Boolean = False)
        Dim settingsFilePath As String
        Dim taskFolderPath As String = ""
        settingsFilePath = ""
        Try
            Dim taskSettings = New ScheduleTaskSettings(ReportName, ScheduleTaskType.Run_On_Demand)

            If Not taskSettings Is Nothing Then
                taskSettings.ScheduleTaskDescription = "ARKSP Task Wizard"
                ' The runner path and the check flag are Shared, so they apply to every
                ' ScheduleTaskSettings instance; they are set before LoadScheduleSettings runs.
                ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & "\ARKSPTaskRunner.exe"
                ScheduleTaskSettings.SuppressTaskParameterCheck = True
                taskSettings.LoadScheduleSettings()
                taskSettings.EnableSchedule = True

                ' The task folder must exist before the settings file is written into it, as the
                ' file path points inside this folder.
                taskFolderPath = Path.Combine(AppNamespace.AppInfo.ApplicationDataPath, "ARKSPSettings\Scheduled Tasks Details\" + ReportName)
                If (Not Directory.Exists(taskFolderPath)) Then
                    Directory.CreateDirectory(taskFolderPath)
                End If

                settingsFilePath = GetScheduleDetailsFilePath(ReportName)
                ' The old settings file is replaced only after the new one has been written
                ' in full, so it stays in place if anything below throws.
                taskSettings.EnableDefaultScheduleParameter = False
                ' For ReportName Sales this gives "Sales" "0", quotes included, so a name with
                ' spaces stays a single argument to the runner.
                taskSettings.ScheduleParameter = """" & ReportName & """ " & """0"""

                ' The form works on the same taskSettings object, so edits made in the dialog are
                ' what gets serialized below.
                If showSettingsDialog Then
                    Dim frm As New CreateScheduleTaskForm(taskSettings)
                    frm.ShowDialog()
                    frm.Dispose()
                End If

                Dim tempFilePath As String = settingsFilePath & ".tmp"
                ' A leftover temp file from an earlier failed run is removed so the new
                ' serialization starts from an empty file.
                If File.Exists(tempFilePath) Then
                    File.Delete(tempFilePath)
                End If
                XmlSerializationManager(Of ScheduleTaskSettings).Serialize(taskSettings, tempFilePath)
                ' File.Replace needs an existing destination and File.Move fails if one exists,
                ' hence the split; passing Nothing keeps no backup of the old file.
                If File.Exists(settingsFilePath) Then
                    File.Replace(tempFilePath, settingsFilePath, Nothing)
                Else
                    File.Move(tempFilePath, settingsFilePath)
                End If
            End If
        Catch ex As Exception
            ' The failure is only logged, so the caller gets no sign that the settings file was
            ' not written.
            Dim ERROR_MESSAGE As String = "PRTaskSerializationManager"
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ERROR_MESSAGE, "SerializeTaskScheduleSettings()-Creating Task Settings xml file", "Task Name: " + ReportName, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Stores the password in the shared field before delegating, because DeSerializeTaskSettings
    ''' reads it from there rather than from a parameter.
    ''' </summary>
    Public Shared Sub RecreateWindowsTask2(ByVal taskName As String, Optional ByVal createIfMissing As Boolean = False, Optional ByVal updatePasswordOnly As Boolean = False, Optional ByVal password As String = "")

        Try
            m_Password = password
            DeSerializeTaskSettings(taskName, createIfMissing, updatePasswordOnly)

        Catch ex As Exception
            Dim ERROR_MESSAGE As String = "PRTaskSerializationManager"
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ERROR_MESSAGE, "RecreateWindowsTask()", ex.Message, "Task Name: " + taskName)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads saved settings for taskName, then either saves a new password directly or lets the
    ''' user edit them in the dialog; a missing file leads to CreateScheduleTask only when
    ''' createIfMissing is set.
    ''' </summary>
    Private Shared Sub DeSerializeTaskSettings(ByVal taskName As String, Optional ByVal createIfMissing As Boolean = False, Optional ByVal updatePasswordOnly As Boolean = False)
        Dim settingsFilePath As String
        Dim taskSettings As ScheduleTaskSettings = Nothing
        settingsFilePath = ""
        Dim frm As CreateScheduleTaskForm = Nothing

        Try
            settingsFilePath = GetScheduleDetailsFilePath(taskName)
            If (File.Exists(settingsFilePath)) Then
                ' If deserialization returns Nothing, none of the branches below run and nothing
                ' is shown or logged.
                taskSettings = XmlSerializationManager(Of ScheduleTaskSettings).Deserialize(settingsFilePath)
                If Not taskSettings Is Nothing Then
                    ScheduleTaskSettings.SuppressTaskParameterCheck = True
                    taskSettings.EnableSchedule = True
                    taskSettings.ScheduleTaskDescription = "ARKSP Task Wizard"
                    ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & "\ARKSPTaskRunner.exe"
                    ' The comparison ignores case, so Sales and SALES match; on a real mismatch
                    ' the user is told and the stored name is overwritten with taskName.
                    If (String.Compare(taskSettings.ScheduleTaskName, taskName, True, System.Globalization.CultureInfo.InvariantCulture) <> 0) Then
                        System.Windows.Forms.MessageBox.Show("The selected ARKSP Task Name " & taskName & " and Windows Schedule Task Name available in the schedule settings do not match. Click OK to continue.", AppPaths.AppPaths.GetAppIdentity().ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        taskSettings.ScheduleTaskName = taskName
                    End If
                    taskSettings.EnableDefaultScheduleParameter = False
                    taskSettings.ScheduleParameter = """" & taskName & """ " & """0"""

                    ' Password-only mode skips the dialog and saves at once, marking the password
                    ' as changed so the new value is applied.
                    If updatePasswordOnly Then
                        taskSettings.HasPasswordChanged = True
                        taskSettings.Password = m_Password
                        taskSettings.SaveScheduleSettings()
                    Else
                        frm = New CreateScheduleTaskForm(taskSettings)
                        frm.ShowDialog()
                        frm.Dispose()
                    End If
                    Return
                End If
            Else
                ' CreateScheduleTask is called with the dialog enabled, so the user sets up the
                ' missing task interactively.
                If createIfMissing Then
                    ScheduleTaskManager.CreateScheduleTask(taskName, True)
                End If
            End If
        Catch ex As Exception
            ' Unlike CreateScheduleTask, a failure here is both shown to the user and logged,
            ' naming the file path that was tried.
            System.Windows.Forms.MessageBox.Show("Could not load schedule task settings from '" & settingsFilePath & "'" & vbCrLf & vbCrLf & ex.Message, AppPaths.AppPaths.GetAppIdentity().ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRTaskSerializationManager", "DeSerializeTaskScheduleSettings()", "Could not load schedule task settings from '" & settingsFilePath & "'", ex.Message, "Task Name: " + taskName)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the settings file path inside the task folder that CreateScheduleTask creates.
    ''' </summary>
    Private Shared Function GetScheduleDetailsFilePath(ByVal taskName As String) As String
        Dim filePath As String = ""
        Try
            filePath = Path.Combine(AppNamespace.AppInfo.ApplicationDataPath, "ARKSPSettings\Scheduled Tasks Details\" + taskName + "\ScheduleDetails.XML")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PRTaskSerializationManager", "GetScheduleDetailsFilePath()", "Task Name: " + taskName, ex.Message)
        End Try
        ' If building the path threw, the error is logged and an empty string is returned.
        Return filePath
    End Function
End Class
