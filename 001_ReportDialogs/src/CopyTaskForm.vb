''' <summary>
''' Dialog that copies a Windows scheduled task to a new name. The constructor pre-fills the source
''' task name and the Run As account, and on display focus moves to the target-name box. The OK
''' button and Enter in any text box both call CreateCopyTask. CreateCopyTask rebuilds a missing
''' source task first, then checks the target name and copies the task with the entered account and
''' password.
''' </summary>
Public Class CopyTaskForm
 Public Sub New(ByVal taskName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TxtCopyTask.Text = taskName 'Name
        Me.TxtRunAs.Text = Environment.UserDomainName & "\" & Environment.UserName 'Run As
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click

        CreateCopyTask()

    End Sub
Private Sub CopyTaskForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        TxtSaveAs.Focus()
        ' This only marks OK as the default button visually; the KeyDown handler below handles the
        ' Enter key.
        CmdOk.NotifyDefault(True)
    End Sub

Private Sub txtSaveAs_onKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtCopyTask.KeyDown, TxtPassword.KeyDown, TxtRunAs.KeyDown, TxtSaveAs.KeyDown

        If e.KeyValue = Keys.Enter Then

            CreateCopyTask()

        End If

    End Sub

    Private Sub CreateCopyTask()

        Dim settings As AppGlobals.RepeatSettings
        Dim targetName As String
        Dim sourceTaskName As String = ""

        sourceTaskName = Me.TxtCopyTask.Text

        ' The copy needs an existing source task, so a missing one is recreated first with the
        ' entered password before the copy goes on.
        If Not TaskScheduleForm.JobExists(Trim(Me.TxtCopyTask.Text)) Then

            MessageBox.Show("Unable to find the scheduled task '" & sourceTaskName & "'. It may renamed or deleted by the user. Source task '" & sourceTaskName & "' will be created first and then destination task will be created.", "Collecting Task properties", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Dim password As String = ""
            password = Trim(Me.TxtPassword.Text)

            ScheduleTaskManager.RecreateWindowsTask2(sourceTaskName, True, True, password)

        End If

        settings = New AppGlobals.RepeatSettings
        targetName = Trim(TxtSaveAs.Text)

        ' A name of only spaces trims to empty and is rejected here, leaving the dialog open.
        If targetName = "" Then
            MessageBox.Show("Target task name should not be empty.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            If Not TaskScheduleForm.JobExists(targetName) Then
                settings.RunAs = Me.TxtRunAs.Text
                settings.Password = Me.TxtPassword.Text
                AppGlobals.AppInfo.CopyScheduledTask(Me.TxtCopyTask.Text, targetName, settings)
                Call AppGlobals.AppInfo.SplashScreen(True, 0, True, True)
                ' Setting DialogResult closes a modal dialog and returns OK; the error paths leave
                ' it unset, so the form stays open for correction.
                Me.DialogResult = DialogResult.OK
            Else
                MessageBox.Show("Target task name already exists in windows scheduler. Specify a valid task name.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

    End Sub

End Class
