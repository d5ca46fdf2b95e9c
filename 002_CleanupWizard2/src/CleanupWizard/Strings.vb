''' <summary>The wizard's message texts, by resource id.</summary>
Friend NotInheritable Class Strings
    Friend Const IDS_CLEANUP_CANCEL_MESSAGE As String = "Are you sure you want to cancel the uninstall wizard?"
End Class
