Namespace Global.Licensing

    ''' <summary>
    ''' The runner's licence check, answered by the licence engine (LicenseManager) without its
    ''' dialogs: licensed when activated, a trial while the trial lasts, else no licence.
    ''' </summary>
    Public Class ARKSP_License

        ''' <summary>The rows an evaluation copy exports and prints.</summary>
        Private Const EvaluationRowLimit As Integer = 100

        Private ReadOnly _engine As New LicenseManager()

        Public Sub SetMessageName(ByVal productName As String)
            _engine.ErrorMessage = productName
        End Sub

        Public Sub SetInstallKey(ByVal productCode As String)
            _engine.SupportInfo = productCode
        End Sub

        Public Sub SetVersion(ByVal version As String)
            _engine.SupportEmail = version
        End Sub

        Public Sub SetLicensePath(ByVal folder As String)
            _engine.SetDataFolder(folder)
        End Sub

        ''' <summary>0 licensed, 1 a running trial, 2 no valid licence.</summary>
        Public Function CheckLicenseFiles(ByVal productCode As String, ByVal version As String, ByVal mode As Integer) As Integer
            If _engine.IsActivated Then Return 0
            If _engine.IsTrialValid Then Return 1
            Return 2
        End Function

        Public Function IsEvaluation() As Boolean
            Return Not _engine.IsActivated
        End Function

        Public Function GetdaystoExpire() As Integer
            If _engine.ExpiryDate = "" Then Return 0
            Return _engine.GetDaysRemaining()
        End Function

        Public Function GetMaxEvaluationRecords() As Integer
            Return EvaluationRowLimit
        End Function

    End Class
End Namespace
