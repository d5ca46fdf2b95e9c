''' <summary>
''' The task's running state as the runner keeps it (the task list of the main program shows the
''' same): whether it runs, the action under way and the reports done. The runner does not show it.
''' </summary>
Public Class Frm_SPScheduleList
    Inherits Form

    Public lbl_action As New Label
    Private _reportsDone As Integer

    Public Sub RefreshTaskStatus()
        _reportsDone = ScheduleJobs.ExportedReportRecords.Count
    End Sub

    Public Sub SetRunningState(ByVal isRunning As Boolean, ByVal isReady As Boolean)
        lbl_action.Text = If(isRunning, "Running", If(isReady, "Ready", ""))
    End Sub

    Public Sub EnableControls(ByVal enabled As Boolean)
        Me.Enabled = enabled
    End Sub

    Public Sub AddModifiedDetails()
        _reportsDone += 1
        lbl_action.Text = _reportsDone & " report(s) done."
    End Sub

End Class

Namespace Launcher
    ''' <summary>The runner's screens as its helpers reach them: the main form is the runner's window.</summary>
    Friend Class AppAccessors
        Friend Shared ReadOnly Forms As New AppAccessors

        Friend ReadOnly Property MainForm() As TaskRunnerForm
            Get
                Return My.Forms.TaskRunnerForm
            End Get
        End Property
    End Class
End Namespace
