Imports Pelvera.ARKSP.ProductConfiguration

Namespace Global.Licensing

    ''' <summary>
    ''' The runner's licence check under the name it uses, answered by the application layer's
    ''' EvaluationManager (the licence engine, without its dialogs): 0 licensed, 1 a running trial,
    ''' 2 no valid licence.
    ''' </summary>
    Public Class ARKSP_License

        ''' <summary>
        ''' Each ARKSP_License creates its own EvaluationManager, and every method below hands its
        ''' work on to it.
        ''' </summary>
        Private ReadOnly _evaluation As New EvaluationManager()

        Public Sub SetMessageName(ByVal productName As String)
            ' Passes the product name to InitializeEvaluation; nothing else is set here.
            _evaluation.InitializeEvaluation(productName)
        End Sub

        Public Sub SetInstallKey(ByVal productCode As String)
            _evaluation.SetProductCode(productCode)
        End Sub

        Public Sub SetVersion(ByVal version As String)
            _evaluation.SetProductVersion(version)
        End Sub

        Public Sub SetLicensePath(ByVal folder As String)
            _evaluation.SetEvaluationFolderPath(folder)
        End Sub

        Public Function CheckLicenseFiles(ByVal productCode As String, ByVal version As String, ByVal mode As Integer) As Integer
            ' CShort throws an OverflowException for a mode outside the Short range, before any
            ' licence state is read.
            Select Case _evaluation.GetAppLicenseStatus(productCode, version, CShort(mode))
                Case EvaluationManager.LicenseChangeState.Licensed
                    Return 0
                Case EvaluationManager.LicenseChangeState.TrialByDays
                    Return 1
            End Select
            ' Any state other than Licensed or TrialByDays falls through to 2.
            Return 2
        End Function

        Public Function IsEvaluation() As Boolean
            Return _evaluation.IsEvaluationVersion()
        End Function

        Public Function GetdaystoExpire() As Integer
            ' Passes on EvaluationManager's day count unchanged.
            Return _evaluation.GetEvaluationDays()
        End Function

        Public Function GetMaxEvaluationRecords() As Integer
            Return _evaluation.GetMaxRecords()
        End Function

    End Class
End Namespace
