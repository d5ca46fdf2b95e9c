Namespace Global.IisLogService

    ''' <summary>
    ''' Each delegate pairs the sender with the event-arguments type of its own operation, so a
    ''' handler receives the result of the call that completed.
    ''' </summary>
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    Public Delegate Sub GetIISLogTypeCompletedEventHandler(ByVal sender As Object, ByVal e As GetIISLogTypeCompletedEventArgs)
    Public Delegate Sub GetIISLogFilePathCompletedEventHandler(ByVal sender As Object, ByVal e As GetIISLogFilePathCompletedEventArgs)
    Public Delegate Sub GetIISLogFormatCompletedEventHandler(ByVal sender As Object, ByVal e As GetIISLogFormatCompletedEventArgs)

End Namespace
