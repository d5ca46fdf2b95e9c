Imports AdminReport

''' <summary>
''' The run's progress as the runner's window follows it: a progress notifier (the collectors'
''' own, or one of the runner's) under the names the window uses.
''' </summary>
Public Class ProgressDialog

    Private WithEvents _notifier As ProgressNotifier

    Public Event TaskRunnerCancel(ByVal sender As Object, ByVal bCancel As Boolean)
    Public Event ProgressStyleChanged(ByVal sender As Object, ByVal bMarquee As Boolean)
    Public Event StatusUpdate(ByVal sender As Object, ByVal oArgs As StatusUpdateEventArgs)

    Public Sub New()
        Me.New(New ProgressNotifier)
    End Sub

    Private Sub New(ByVal notifier As ProgressNotifier)
        _notifier = notifier
    End Sub

    ''' <summary>A collector's progress (GetReportCollectionProcess) drives the window.</summary>
    Public Shared Widening Operator CType(ByVal notifier As ProgressNotifier) As ProgressDialog
        Return New ProgressDialog(notifier)
    End Operator

    Public Sub Start(ByVal action As String, ByVal percentage As Integer)
        _notifier.RaiseStatus(action, percentage)
    End Sub

    Public Sub Start(ByVal reportName As String, ByVal action As String)
        _notifier.RaiseStatus(reportName, action)
    End Sub

    Public Sub Start(ByVal percentage As Integer)
        _notifier.RaiseStatus(percentage)
    End Sub

    Public Sub SetCancelEnabled(ByVal enabled As Boolean)
        _notifier.RaiseCancelState(enabled)
    End Sub

    Private Sub OnStatusChanged(ByVal sender As Object, ByVal e As StatusEventArgs) Handles _notifier.StatusChanged
        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(e))
    End Sub

    Private Sub OnCancelStateChanged(ByVal sender As Object, ByVal canAllowCancel As Boolean) Handles _notifier.CancelStateChanged
        RaiseEvent TaskRunnerCancel(Me, canAllowCancel)
    End Sub

    Private Sub OnMarqueeChanged(ByVal sender As Object, ByVal marquee As Boolean) Handles _notifier.MarqueeChanged
        RaiseEvent ProgressStyleChanged(Me, marquee)
    End Sub

End Class

''' <summary>One progress step: the report line, the action line and the percentage.</summary>
Public Class StatusUpdateEventArgs
    Inherits EventArgs

    Private ReadOnly _status As StatusEventArgs

    Public Sub New(ByVal status As StatusEventArgs)
        _status = status
    End Sub

    Public Function GetReportName() As String
        Return _status.Title
    End Function

    Public Function GetActionName() As String
        Return _status.Text
    End Function

    ''' <summary>A step with text carries its percentage as Index; a bare percentage comes as Code.</summary>
    Public Function GetPercentage() As Integer
        If _status.Text Is Nothing AndAlso _status.Title Is Nothing Then Return _status.Code
        Return _status.Index
    End Function

End Class
