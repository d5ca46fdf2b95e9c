Imports System.Globalization
Imports System.IO

Namespace Licensing
    ''' <summary>
    ''' The licence engine's shared state and helpers: the work and data files (an encrypted record
    ''' store), the file cipher, expiry and time-left arithmetic, folder choice and key install.
    ''' </summary>
    Friend Module SetupHelpers
        Public Enum SetupState
            Rejected
            NotActivated
        End Enum

        Public WorkFolder, AppTitle, PackageName, PackageVersion, DestinationFolder, BaseFolder, SettingsFileName As String
        Public WorkFileName, ReportFileName, UserName, SourceFolder, ReportFilePath, ProductCode, CurrentProductCode As String
        Public ServerAddress, BackupExtension, LicenseKey As String
        Public UseBackup, ShowProgress, IsSilent, AllowOverwrite, NewLicenseUsed As Boolean
        Public TimeoutSeconds, RetryCount As Short
        Public CurrentStatus As LicenseManager.LicenseMode2
        Public LastResult As LicenseManager.ActivationResult = LicenseManager.ActivationResult.Cancelled
        Public ProgressCallbackHandler As LicenseManager.ActivationCallback

        ' LicenseForm reads the licence record with these; RegistrationForm uses the same section.
        Public ReadOnly ProductId As String = PackedStringTable.ReadCommand()
        Public ReadOnly ConfigSection As String = PackedStringTable.LoadConfigSection()
        ' RegistrationForm opens LicenseViewForm in sample-key mode under this name.
        Public ReadOnly gst_FORMTYPE_LICENSE_KEY_INSERT As String = PackedStringTable.LoadString5382Len42()

        Public ReadOnly PathSeparator As String = Path.DirectorySeparatorChar
        Public Const FieldSeparator As String = vbCrLf, LineSeparator As String = " ", SectionSeparator As String = vbCrLf
        Public Const InfoOpen As String = " (", InfoClose As String = ")", DefaultCompany As String = ""
        Public Const ActCodeStandard As String = "Standard", ActCodeSite As String = "Site", ActCodeNetwork As String = "Network"
        Public Const ActCodeTimed As String = "Timed", ActCodeTimedBasic As String = "TimedBasic"
        Public Const DaysTextStart As String = "Trial day ", DaysTextMiddle As String = " of ", DaysTextEnd As String = "." & vbCrLf

        ' Texts of the About/licence dialog.
        Public Const InfUserLblTit As String = "About ", InfUserLblPrad As String = " version ", InfUserLblPd As String = "The license information can't be read: "
        Public Const AbtBoxLblCRWhrs As String = " All rights reserved.", AbtBoxLblLicto As String = "Licensed to: ", AbtBoxBtnViewLic As String = "View License"
        Public Const AbtBoxLblNoLic As String = "No license is installed." & vbCrLf, AbtBoxLblTryVer As String = "This is a trial version. Click Register to enter a license key."
        Public Const AbtBoxNmeLic As String = "This copy is licensed to """, AbtBoxWrrntBgn As String = "It is provided under the terms of the license agreement", AbtBoxWrrntEnd As String = ", without any other warranty."
        Public Const IntVerStrWrrntBglft As String = "1", AbtBoxTtTxt As String = "Click Modify to move the application data folder."
        Public Const LicenseAgreementFile As String = "License.txt", InfUserRnleg As String = "http://www.pelvera.example"

        ' Validator reads the registration dialog's outcome under this name.
        Public ReadOnly Property DialogConfirmed As Boolean
            Get
                Return NewLicenseUsed
            End Get
        End Property

        ''' <summary>Mode 1 decrypts, any other mode encrypts (Base64 of Triple DES).</summary>
        Public Function EncryptOrDecrypt(ByVal mode As Integer, ByVal text As String) As String
            If text = "" Then Return ""
            Dim key() As Byte = System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes("Licensing" & PackageName))
            Dim cipher As New TripleDesCipher(key, key.Take(8).ToArray())
            Return If(mode = 1, cipher.Decrypt(text), cipher.Encrypt(text))
        End Function

        ''' <summary>
        ''' Reads, writes or clears one record of an encrypted file. The record is named by section,
        ''' name and key; its 23 fields are s1..s9, n and t1..t13. A read fills every field (empty when
        ''' not stored); a write stores the non-empty fields; a clear drops the record first. A record
        ''' with neither name nor key is a log: its values are appended as lines of their own.
        ''' Callers pass the action and the section in either order.
        ''' </summary>
        Public Sub ReadWriteConfig(ByVal command As String, ByVal section As String, ByVal file As String, ByVal name As String, ByVal key As String,
                ByRef s1 As String, ByRef s2 As String, ByRef s3 As String, ByRef s4 As String, ByRef s5 As String, ByRef s6 As String, ByRef s7 As String, ByRef s8 As String, ByRef s9 As String,
                ByRef n As Short, ByRef t1 As String, ByRef t2 As String, ByRef t3 As String, ByRef t4 As String, ByRef t5 As String, ByRef t6 As String, ByRef t7 As String,
                ByRef t8 As String, ByRef t9 As String, ByRef t10 As String, ByRef t11 As String, ByRef t12 As String, ByRef t13 As String)
            Dim reads() As String = {PackedStringTable.ReadCommand(), PackedStringTable.ReadAction(), PackedStringTable.LoadConfigAction()}
            Dim writes() As String = {PackedStringTable.WriteCommand(), PackedStringTable.WriteAction()}
            Dim actions() As String = reads.Concat(writes).Concat({PackedStringTable.ClearAction()}).ToArray()
            If Not actions.Contains(command) AndAlso actions.Contains(section) Then
                Dim swap As String = command : command = section : section = swap
            End If
            Dim lines As New List(Of String)
            If IO.File.Exists(file) Then lines.AddRange(Split(EncryptOrDecrypt(1, IO.File.ReadAllText(file)), FieldSeparator))
            Dim tag As String = section & "|" & name & "|" & key & "|"
            Dim f() As String = {s1, s2, s3, s4, s5, s6, s7, s8, s9, If(n = 0, "", CStr(n)), t1, t2, t3, t4, t5, t6, t7, t8, t9, t10, t11, t12, t13}

            If reads.Contains(command) OrElse Not actions.Contains(command) Then
                For i As Integer = 0 To 22
                    Dim prefix As String = tag & i & "="
                    f(i) = ""
                    For Each line As String In lines
                        If line.StartsWith(prefix) Then
                            f(i) = line.Substring(prefix.Length)
                            Exit For
                        End If
                    Next
                Next
                s1 = f(0) : s2 = f(1) : s3 = f(2) : s4 = f(3) : s5 = f(4) : s6 = f(5) : s7 = f(6) : s8 = f(7) : s9 = f(8) : n = CShort(Val(f(9)))
                t1 = f(10) : t2 = f(11) : t3 = f(12) : t4 = f(13) : t5 = f(14) : t6 = f(15) : t7 = f(16) : t8 = f(17) : t9 = f(18) : t10 = f(19) : t11 = f(20) : t12 = f(21) : t13 = f(22)
                Return
            End If

            If Not writes.Contains(command) Then RemoveLines(lines, tag)
            For i As Integer = 0 To 22
                Dim prefix As String = tag & i & "="
                If f(i) = "" Then Continue For
                If name = "" AndAlso key = "" Then
                    lines.Add(f(i))
                Else
                    RemoveLines(lines, prefix)
                    lines.Add(prefix & f(i))
                End If
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            lines.RemoveAll(AddressOf String.IsNullOrEmpty)
            IO.File.WriteAllText(file, EncryptOrDecrypt(0, Join(lines.ToArray(), FieldSeparator)))
        End Sub

        Private Sub RemoveLines(ByVal lines As List(Of String), ByVal prefix As String)
            For i As Integer = lines.Count - 1 To 0 Step -1
                If lines(i).StartsWith(prefix) Then lines.RemoveAt(i)
            Next
        End Sub

        Private Function ParseDate(ByVal dateText As String) As Date
            Return Date.Parse(dateText, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The time between now and the date as days, hours, minutes and seconds (each counted
        ''' without sign), and the signed total in seconds (negative when the date is in the future).
        ''' </summary>
        Public Sub CalculateTimeLeft(ByVal dateText As String, ByVal interval As String, ByRef days As Short, ByRef hours As Short,
                ByRef minutes As Short, ByRef seconds As Integer, ByRef total As Integer)
            Dim span As TimeSpan = Now - ParseDate(dateText)
            days = CShort(Math.Abs(span.Days)) : hours = CShort(Math.Abs(span.Hours)) : minutes = CShort(Math.Abs(span.Minutes))
            seconds = Math.Abs(span.Seconds) : total = CInt(span.TotalSeconds)
        End Sub

        ''' <summary>A date that is past, or that can't be read, has expired.</summary>
        Public Function IsExpired(ByVal dateText As String) As Boolean
            Dim value As Date
            Return Not Date.TryParse(dateText, CultureInfo.InvariantCulture, DateTimeStyles.None, value) OrElse value < Now
        End Function

        ''' <summary>An activation code is valid only when the licence server confirms it.</summary>
        Public Function IsValid(ByVal code As String) As Boolean
            Return LicenseServer.Confirm(PackageName, PackageVersion, "", code)
        End Function

        Public Function ParseState(ByVal productCode As String, ByVal state As SetupState) As LicenseManager.ActivationResult
            If productCode = PackedStringTable.BlockedCode() Or productCode = PackedStringTable.BlockedCodeLower() Then Return LicenseManager.ActivationResult.Blocked
            If state = SetupState.Rejected Then Return LicenseManager.ActivationResult.InvalidKey
            Return If(IsSilent, LicenseManager.ActivationResult.Expired, LicenseManager.ActivationResult.Retry)
        End Function

        Public Function SelectFolder(ByVal ownerHandle As Integer) As String
            Using dialog As New FolderBrowserDialog
                If dialog.ShowDialog(NativeWindow.FromHandle(New IntPtr(ownerHandle))) = DialogResult.OK Then Return dialog.SelectedPath
            End Using
            Return ""
        End Function

        ''' <summary>
        ''' Installs a key (online) or a licence file (offline). Both are confirmed by the licence
        ''' server; ret is nonzero when it accepts.
        ''' </summary>
        Public Sub RunInstall(ByVal packageName As String, ByVal packageVersion As String, ByVal mode As String, ByVal keyOrPath As String, ByRef ret As Integer)
            ret = If(LicenseServer.Confirm(packageName, packageVersion, mode, keyOrPath), 1, 0)
            LastResult = If(ret <> 0, LicenseManager.ActivationResult.Success, LicenseManager.ActivationResult.InvalidKey)
        End Sub

        Public Sub SetBaseFolder(ByVal folder As String)
            Dim checker As New Validator
            checker.SetTargetPath(folder)
        End Sub

        ''' <summary>The product (activation) id kept in the work file.</summary>
        Public Function ReadConfigValue(ByVal packageName As String, ByVal packageVersion As String) As String
            Return New Validator().ReadOutputValue(packageName, packageVersion)
        End Function

        ''' <summary>Gives the title that the About dialog shows; the licence fields come in already read.</summary>
        Public Sub BuildCommandLine(ByVal packageName As String, ByVal title As String, ByVal unused As String, ByRef devices As String, ByRef approvedDevices As String,
                ByRef seats As Short, ByRef reserved As String, ByRef isActive As String, ByRef serial As String)
            reserved = If(title = "", AppTitle, title)
        End Sub
    End Module
End Namespace
