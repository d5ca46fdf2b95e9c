Imports System.Diagnostics

Public Class ProfileToolTests

    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), "profiletool-" & Guid.NewGuid().ToString("N"))

    ''' <summary>Runs the profile tool as 007 starts it, with the user's folders under a new home.</summary>
    Private Function RunTool(ParamArray arguments() As String) As Integer
        Dim tool As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ARKSPProfileManager.exe")
        Dim start As New ProcessStartInfo("mono", """" & tool & """ " & String.Join(" ", arguments.Select(Function(a) """" & a & """")))
        start.UseShellExecute = False
        start.EnvironmentVariables("HOME") = home
        Using process As Process = Process.Start(start)
            process.WaitForExit()
            Return process.ExitCode
        End Using
    End Function

    Private Function DataFolder() As String
        Return Path.Combine(home, "ARKSP2007")
    End Function

    <Fact>
    Public Sub CreatesAProfileThenExtendsIt()
        Assert.Equal(1, RunTool("Finance", "Reports,Tasks"))
        Assert.Equal(1, RunTool("Finance", "Tasks;Export"))

        Dim profiles As String = File.ReadAllText(Path.Combine(DataFolder(), "Profiles.xml"))
        Assert.Equal(3, profiles.Split({"<Command>"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("<Command>Export</Command>", profiles)
        Dim log As String = File.ReadAllText(Directory.GetFiles(Path.Combine(DataFolder(), "Log")).Single())
        Assert.StartsWith("Admin Report Kit", log.TrimStart(ChrW(&HFEFF)))
        Assert.Contains("Product Edition:", log)
        Assert.Contains("Profile created successfully", log)
        Assert.Contains("Profile already exists", log)
    End Sub

    <Fact>
    Public Sub OneArgumentIsRefusedWithExitCodeZero()
        Assert.Equal(0, RunTool("Finance"))
        Dim log As String = File.ReadAllText(Directory.GetFiles(Path.Combine(DataFolder(), "Log")).Single())
        Assert.Contains("Arguments is not equal to three", log)
        Assert.False(File.Exists(Path.Combine(DataFolder(), "Profiles.xml")))
    End Sub

End Class
