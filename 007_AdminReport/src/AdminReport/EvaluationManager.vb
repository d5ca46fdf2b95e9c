Imports Licensing

Namespace Pelvera.ARKSP.ProductConfiguration

    ''' <summary>
    ''' The application layer's licence and evaluation questions, answered by the licence engine
    ''' (Licensing.LicenseManager).
    ''' </summary>
    Public Class EvaluationManager

        ''' <summary>
        ''' This is the caller's callback type. ShowAboutDialog wraps it in the engine's
        ''' AppDataMovedHandler.
        ''' </summary>
        Public Delegate Sub AppDataFolderChangeHandler(ByVal oldPath As String, ByVal newPath As String)
        ''' <summary>
        ''' Receives the licence status that is read again after an activation, through OnActivated.
        ''' </summary>
        Public Delegate Sub LicenseActivatedHandler(ByVal state As LicenseChangeState)

        ''' <summary>Numbered as AppCommon.LicenseStatus, which the callers cast it to.</summary>
        Public Enum LicenseChangeState As Integer
            ''' <summary>
            ''' GetAppLicenseStatus in this class returns only NotChecked, TrialByDays or Licensed.
            ''' The other values exist for the cast.
            ''' </summary>
            NotChecked = 0
            TrialByDays = 1
            Expired = 2
            TrialByDocuments = 3
            DocumentLimitReached = 4
            Licensed = 5
        End Enum

        ''' <summary>The rows an evaluation copy exports and prints (AppCommon's default).</summary>
        Private Const EvaluationRowLimit As Integer = 100

        ''' <summary>
        ''' There is one engine per EvaluationManager. The Set methods write into it and every query
        ''' reads from it, so they act only on the same instance.
        ''' </summary>
        Private ReadOnly _engine As New LicenseManager()
        ''' <summary>
        ''' Holds the handler from the latest ShowAboutDialog call that passed one. OnActivated has
        ''' the engine's signature and cannot receive the handler as an argument.
        ''' </summary>
        Private _activatedHandler As LicenseActivatedHandler

        Public Sub InitializeEvaluation(ByVal productName As String)
            _engine.ErrorMessage = productName
        End Sub

        Public Sub SetProductCode(ByVal productCode As String)
            _engine.SupportInfo = productCode
        End Sub

        Public Sub SetProductVersion(ByVal version As String)
            _engine.SupportEmail = version
        End Sub

        Public Sub SetEvaluationFolderPath(ByVal folder As String)
            _engine.SetDataFolder(folder)
        End Sub

        Public Sub SetVendorCopyright(ByVal copyright As String)
            _engine.SetStatus(copyright)
        End Sub

        Public Sub SetProductDisplayName(ByVal displayName As String, ByVal spaced As Boolean)
            _engine.ShowMessage(displayName, spaced)
        End Sub

        ''' <summary>Licensed when activated, a trial while the trial is valid, else not licensed.</summary>
        Public Function GetAppLicenseStatus(ByVal productCode As String, ByVal version As String, ByVal mode As Short) As LicenseChangeState
            ' Activation is checked first, so an activated copy reports Licensed even while a
            ' trial is still valid. None of the three parameters is read.
            If _engine.IsActivated Then Return LicenseChangeState.Licensed
            If _engine.IsTrialValid Then Return LicenseChangeState.TrialByDays
            Return LicenseChangeState.NotChecked
        End Function

        Public Function GetAppLicenseStatusInClientMode() As LicenseChangeState
            ' The empty codes and mode 1 do not affect the result.
            Return GetAppLicenseStatus("", "", 1S)
        End Function

        Public Function IsEvaluationVersion() As Boolean
            Return Not _engine.IsActivated
        End Function

        ''' <summary>
        ''' When there is no expiry date the result is 0, and the engine is not asked to count days.
        ''' </summary>
        Public Function GetEvaluationDays() As Integer
            If _engine.ExpiryDate = "" Then Return 0
            Return _engine.GetDaysRemaining()
        End Function

        Public Function GetLicenseHolder() As String
            Return _engine.GetOwner()
        End Function

        Public Function GetLicenseId() As String
            Return _engine.RegistrationNumber
        End Function

        Public Function GetLicenseType() As String
            Return _engine.ActivationCode
        End Function

        Public Function GetRemainingDocuments() As Integer
            ' Always 0, whatever the licence state.
            Return 0
        End Function

        Public Function GetMaxRecords() As Integer
            ' Always 100, whether the copy is activated or not.
            Return EvaluationRowLimit
        End Function

        Public Sub ShowAboutDialog(ByVal owner As Object, ByVal showDetails As Boolean, ByVal logo As Object, ByVal programFolder As String, ByVal commonDataFolder As String, ByVal dataFolder As String, ByVal productId As String, ByVal concealDeactivation As Boolean, ByVal folderChanged As AppDataFolderChangeHandler, ByVal activated As LicenseActivatedHandler)
            Dim moved As LicenseManager.AppDataMovedHandler = Nothing
            Dim activation As LicenseManager.ActivationCallback = Nothing
            ' AddressOf on the caller's Invoke wraps the handler in the engine's delegate type.
            If folderChanged IsNot Nothing Then moved = AddressOf folderChanged.Invoke
            ' Without an activation handler the engine receives Nothing, and _activatedHandler
            ' keeps any earlier value.
            If activated IsNot Nothing Then
                _activatedHandler = activated
                activation = AddressOf OnActivated
            End If
            _engine.ShowAboutDialog(owner, showDetails, logo, programFolder, commonDataFolder, dataFolder, productId, concealDeactivation, moved, activation)
        End Sub

        ' The engine's activation is handed on as the licence status that follows it.
        Private Sub OnActivated(ByVal result As LicenseManager.ActivationResult)
            ' The ActivationResult itself is not passed on. The handler receives a status read
            ' afresh from the engine.
            _activatedHandler(GetAppLicenseStatus("", "", 1S))
        End Sub

    End Class
End Namespace
