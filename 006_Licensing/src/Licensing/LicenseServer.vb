Namespace Licensing
    ' Stand-in for the maker's licence server, which confirms keys, licence files and activation
    ' codes. That server can't be had here, so this stand-in refuses every request.
    Friend Module LicenseServer
        Public Function Confirm(ByVal product As String, ByVal version As String, ByVal mode As String, ByVal keyOrCode As String) As Boolean
            Return False
        End Function
    End Module
End Namespace
