Imports System.Diagnostics
Imports AdminReport

''' <summary>
''' Mail and directory look-ups of the application layer against the SMTP sink and the LDAP
''' directory that .ci/run starts on 127.0.0.1 (stubs/Mail, stubs/Directory).
''' </summary>
Public Class DirectoryAndMailTests

    ''' <summary>
    ''' Prefix that the tests complete with a numeric suffix (1001, 2001, 9999) to form the
    ''' identifier passed alongside each account or group name.
    ''' </summary>
    Private Const Sid As String = "S-1-5-21-1004336348-1177238915-682003330-"
    ''' <summary>
    ''' If falls back to the fixed temp folder only when SMTP_SINK_DIR is unset, because
    ''' GetEnvironmentVariable then returns Nothing.
    ''' </summary>
    Private Shared ReadOnly MailFolder As String = If(Environment.GetEnvironmentVariable("SMTP_SINK_DIR"), "/tmp/arksp-mail")

    ''' <summary>
    ''' A shared constructor runs once, before the first test of the class, so every test queries a
    ''' directory that has already been seeded.
    ''' </summary>
    Shared Sub New()
        ' The directory starts empty: add the users and the group (-c: those already there stay).
        Dim start As New ProcessStartInfo("ldapadd", "-c -x -H ldap://127.0.0.1:389/ -D cn=admin,dc=arksp,dc=test -w admin -f """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.ldif") & """")
        ' Shell execution has to be off for the output streams to be redirected, and redirecting
        ' keeps the tool's output out of the test log.
        start.UseShellExecute = False
        start.RedirectStandardError = True
        start.RedirectStandardOutput = True
        ' Blocks until the tool has finished, so no query runs against a half-loaded directory.
        ' The exit code is not checked.
        Process.Start(start).WaitForExit()
    End Sub

    <Fact>
    Public Sub UserPropertiesAndGroupMembersComeFromTheDirectory()
        Dim fullName As String = "", userName As String = "", title As String = "", company As String = ""
        AppCommon.GetAdUserProperties("", "", "", "annlee", Sid & "1001", fullName, userName, title, company, False)
        ' The arrays are compared position by position, so the four outputs must come back in
        ' exactly this order.
        Assert.Equal({"Ann Lee (Sales)", "Ann Lee", "Sales Manager", "Contoso Ltd"}, {fullName, userName, title, company})

        Dim members As New List(Of String)
        AppCommon.GetAdGroupMembers("", "", "", "Sales Team", Sid & "2001", members)
        ' Sorting first makes the check independent of the order in which the directory lists the
        ' members.
        Assert.Equal({"Ann Lee", "Bob Stone"}, members.OrderBy(Function(m) m))
    End Sub

    <Fact>
    Public Sub AnUnknownUserLeavesThePropertiesEmpty()
        Dim fullName As String = "", userName As String = "", title As String = "", company As String = ""
        AppCommon.GetAdUserProperties("", "", "", "nobody", Sid & "9999", fullName, userName, title, company, False)
        ' Each output starts as an empty string, so the concatenation is empty whether the method
        ' clears the outputs or leaves them untouched. Any value it found would make the result
        ' non-empty.
        Assert.Equal("", fullName & userName & title & company)
    End Sub

    <Fact>
    Public Sub AReportMailWithItsZipArrives()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim report As String = Path.Combine(folder, "SiteSummary.csv")
        File.WriteAllText(report, "Site,Owner" & vbCrLf & "Sales,Ann Lee")
        ' The random subject lets the lookup below pick this message out of everything else in the
        ' shared mail folder.
        Dim subject As String = "Site Summary " & Guid.NewGuid().ToString("N")

        Assert.True(AppCommon.SendEmail2("reports@arksp.test", "ann.lee@arksp.test", subject, "The report is attached.", "", "127.0.0.1", report, Path.Combine(folder, "Report.zip")))

        ' The folder is read straight after sending, with no waiting. Single fails if no file
        ' holds the subject, or if more than one does.
        Dim message As String = Directory.GetFiles(MailFolder, "*.eml").Select(Function(f) File.ReadAllText(f)).Single(Function(m) m.Contains(subject))
        Assert.Contains("ann.lee@arksp.test", message)
        Assert.Contains("Report.zip", message)
    End Sub

    <Fact>
    Public Sub ABadAddressIsRefusedAndNotSent()
        ' A single malformed entry in a semicolon-separated list makes the whole list fail.
        Assert.False(AppCommon.ValidateEmailAddresses("ann.lee@arksp.test;bob.stone@arksp"))
        Assert.False(AppCommon.SendEmail2("reports@arksp.test", "not an address", "Refused", "", "", "127.0.0.1", ""))
    End Sub

End Class
