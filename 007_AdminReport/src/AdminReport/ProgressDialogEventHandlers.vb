' Declares delegates and a notifier that a long-running task can use to report progress. A status
' update can be an integer code, text with an index, or an action title with status text. Separate
' events carry a flag for whether cancelling is allowed and an on/off flag for a marquee. Each
' Raise method wraps its arguments and raises the matching event on the caller's thread, passing
' the notifier as sender.
Namespace AdminReport
    Public Delegate Sub StatusChangedHandler(ByVal sender As Object, ByVal e As StatusEventArgs)
    Public Delegate Sub CancelStateChangedHandler(ByVal sender As Object, ByVal canAllowCancel As Boolean)
    Public Delegate Sub MarqueeChangedHandler(ByVal sender As Object, ByVal marquee As Boolean)

    Public Class ProgressNotifier


#Region " Declarations "

        Public Event StatusChanged As StatusChangedHandler

        Public Event CancelStateChanged As CancelStateChangedHandler

        Public Event MarqueeChanged As MarqueeChangedHandler

#End Region

#Region " Methods "

        Public Overloads Sub RaiseStatus(ByVal value As Integer)
            RaiseEvent StatusChanged(Me, New StatusEventArgs(value))
        End Sub

        Public Overloads Sub RaiseStatus(ByVal value As String, ByVal valueLength As Integer)
            RaiseEvent StatusChanged(Me, New StatusEventArgs(value, valueLength))
        End Sub

        Public Overloads Sub RaiseStatus(ByVal action As String, ByVal status As String)
            RaiseEvent StatusChanged(Me, New StatusEventArgs(action, status))
        End Sub

        Public Sub RaiseCancelState(ByVal canAllowCancel As Boolean)
            RaiseEvent CancelStateChanged(Me, canAllowCancel)
        End Sub

        Public Sub RaiseMarquee(ByVal marquee As Boolean)
            RaiseEvent MarqueeChanged(Me, marquee)
        End Sub

#End Region

    End Class
End Namespace
