' Collects a password for an existing schedule task setting and saves it. Task name and run-as
' user are filled in when the form is shown. OK stores a non-empty trimmed password, saves and
' closes with OK; otherwise it prompts and refocuses the password box.
Imports Pelvera.Office.Application.Schedule

Public Class CreateScheduleTaskForm : Inherits Form

    Dim mScheduleTaskSetting As ScheduleTaskSettings
    Sub New(ByVal aScheduleTaskSetting As ScheduleTaskSettings)
        InitializeComponent()
        mScheduleTaskSetting = aScheduleTaskSetting
        ' The flag is already True here, before any password is typed, even if the dialog is later
        ' cancelled.
        mScheduleTaskSetting.HasPasswordChanged = True
    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        Me.TaskNameTextBox.Text = mScheduleTaskSetting.ScheduleTaskName
        Me.RunAsTextBox.Text = mScheduleTaskSetting.UserName
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim strPassword As String = ""
            ' Trimming means a password made only of spaces is rejected.
            strPassword = Trim(Me.PasswordTextBox.Text)
            If Not String.IsNullOrEmpty(strPassword) Then
                mScheduleTaskSetting.HasPasswordChanged = True
                mScheduleTaskSetting.Password = strPassword
                mScheduleTaskSetting.SaveScheduleSettings()
                ' Reached only if SaveScheduleSettings does not throw, so a failed save leaves the
                ' dialog open and shows the error.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                System.Windows.Forms.MessageBox.Show("Password should not be empty", AppPaths.AppPaths.GetAppIdentity().PowerReportingMessagefromResource, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If Me.PasswordTextBox.CanFocus Then
                    Me.PasswordTextBox.Focus()
                End If
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "Re-create Windows Schedule", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    
End Class
