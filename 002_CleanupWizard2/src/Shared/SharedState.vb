Namespace [Shared]

    Public Class SharedState

        Public DeleteExports As Boolean = False
        Public CleanUpTasks As Boolean = False
        Public UninstallProduct As Boolean = False

        'Application Log Folder Path
        Public Shared AppDataFolder As String

        ''' <summary>
        ''' The data root that holds Log, Export, PowerReports and ARKSPSettings (AppCommon.GetAppDataPath).
        ''' </summary>
        Public Shared ConfigurationPath As String

    End Class

End Namespace
