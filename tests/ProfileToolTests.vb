Imports System.Diagnostics
Imports Pelvera.Office.Application.WindowsManagement

Public Class ProfileToolTests

    Private Const Login As String = "profiletool-login"
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own home folder and its own
    ''' log.
    ''' </summary>
    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), "profiletool-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Runs the profile tool as 007 starts it, with the user's folders under a new home and the
    ''' credential store this process reads.
    ''' </summary>
    Private Function RunTool(ParamArray arguments() As String) As Integer
        Dim tool As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ARKSPProfileManager.exe")
        ' Each argument is quoted, so a value with spaces stays a single argument.
        Dim start As New ProcessStartInfo("mono", """" & tool & """ " & String.Join(" ", arguments.Select(Function(a) """" & a & """")))
        start.UseShellExecute = False
        start.EnvironmentVariables("HOME") = home
        ' HOME is moved, and XDG_CONFIG_HOME is fixed to this process's application-data folder,
        ' so the tool's credential store stays where the test reads it.
        start.EnvironmentVariables("XDG_CONFIG_HOME") = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Using process As Process = Process.Start(start)
            process.WaitForExit()
            Return process.ExitCode
        End Using
    End Function

    Private Function Log() As String
        ' Single expects exactly one log file, even after the two runs of the first test.
        Return File.ReadAllText(Directory.GetFiles(Path.Combine(home, "ARKSP2007", "Log")).Single())
    End Function

    <Fact>
    Public Sub StoresTheLoginsProfileThenUpdatesItsPassword()
        Try
            ' 1 is the exit code for success. The second run with the same login updates the
            ' stored password.
            Assert.Equal(1, RunTool(Login, "Secret1"))
            Assert.Contains(Login, CredentialStore.AllProfiles())
            Assert.Equal("Secret1", CredentialStore.GetCredentials(Login).Password)
            Assert.Equal(1, RunTool(Login, "Other2"))
            Assert.Equal("Other2", CredentialStore.GetCredentials(Login).Password)
        Finally
            ' Deletes the credential only if it was stored, so the cleanup does not fail after an
            ' earlier error.
            If CredentialStore.LoadCredentials(Login) Then StoredCredential.Delete(Login, StoredCredentialType.Generic)
        End Try
        Dim text As String = Log()
        ' TrimStart removes a leading byte order mark before the start of the text is compared.
        Assert.StartsWith("Admin Report Kit", text.TrimStart(ChrW(&HFEFF)))
        Assert.Contains("Product Edition:", text)
        Assert.Contains("Profile created successfully", text)
        Assert.Contains("Profile already exists", text)
    End Sub

    <Fact>
    Public Sub OneArgumentIsRefusedWithExitCodeZero()
        ' A single argument gives exit code 0 and stores no profile.
        Assert.Equal(0, RunTool(Login))
        Assert.Contains("Arguments is not equal to three", Log())
        Assert.False(CredentialStore.LoadCredentials(Login))
    End Sub

End Class
