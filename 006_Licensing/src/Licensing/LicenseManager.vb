Namespace Licensing
    ''' <summary>
    ''' Holds the licensing state for one product. It reads an encrypted data file of launch entries
    ''' and limits, records each launch, loads product and customer data from a config section, and
    ''' drives the activation and registration dialogs. Most settings are read and written through
    ''' SetupHelpers rather than kept in fields of this instance.
    ''' </summary>
    Public Class LicenseManager

        ''' <summary>
        ''' This is the ANSI Win32 call. It fills the buffer with the system directory path and
        ''' returns the number of characters written, which GetSystemFolder uses to cut off the
        ''' padding.
        ''' </summary>
        Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

        ''' <summary>
        ''' ReadDataFile supplies this limit. IsEntryValid accepts only entries whose day difference
        ''' is below it, so a value of 0 (missing file or no limit part) makes every stored entry
        ''' fail.
        ''' </summary>
        Private allowedCount As Short
        ''' <summary>
        ''' Holds the count that CalculateTimeLeft reports for the first stored entry. CheckEntries
        ''' publishes it plus one as SetupHelpers.RetryCount.
        ''' </summary>
        Private elapsedCount As Short
        ''' <summary>
        ''' Mirrors SetupHelpers.AllowOverwrite. ReadDataFile clears both first, sets this flag per
        ''' limit or no-limit part, and copies it out only after every part has been read.
        ''' </summary>
        Private allowOverwriteFlag As Boolean

        ''' <summary>
        ''' Stores recorded launch timestamps, 1-based: ReDim Preserve grows the array to
        ''' entryCount, so slot 0 is never filled. entryCount is capped at 25000, the point at which
        ''' CheckEntries refuses.
        ''' </summary>
        Private entries() As String
        Private entryCount As Short

        ''' <summary>
        ''' Set by a data-file part carrying the unlock marker or an unlimited limit. RunActivation
        ''' then skips the launch checks and dialogs.
        ''' </summary>
        Private isUnlocked As Boolean

        ''' <summary>
        ''' Created in New and used by the status, title and control members. RunActivation closes
        ''' it and sets it to Nothing, so those members work only before that call.
        ''' </summary>
        Private activationDialog As ActivationForm
        Private registrationDialog As RegistrationForm

        ''' <summary>
        ''' In Wrapped mode, RunActivation repeats the first and last character of the activation
        ''' ID.
        ''' </summary>
        Public Enum LicenseMode2
            Plain
            Wrapped
        End Enum

        Public Enum ActivationResult
            Success
            Retry
            Expired
            InvalidKey
            Blocked
            Cancelled
        End Enum
        ''' <summary>
        ''' Takes the first non-empty header part from the data file or the first ShowMessage text,
        ''' whichever arrives first. Neither overwrites it later.
        ''' </summary>
        Private headerText As String
        Private captionText As String
        Private spareCount As Short

        Private spareFlag As Boolean

        ''' <summary>
        ''' Keeps the first non-empty text passed to SetStatus. RunActivation re-applies it on every
        ''' dialog pass.
        ''' </summary>
        Private statusMessage As String

        ''' <summary>
        ''' Raised by RaiseActivated, before the SetupHelpers progress callback runs.
        ''' </summary>
        Public Event Activated As ActivatedHandler

        Public Title As String
        Private dataFilePath As String
        Private productCode As String
        Private serverNameText As String
        Private serverPortText As String
        Private ownerName As String
        Private contactEmailAddress As String

        ''' <summary>
        ''' These fields, down to releaseNotesText, are filled only by the storing branch of
        ''' ExchangeProductData or LoadProductInfo (any mode other than 1 or 2). Until then they
        ''' stay empty.
        ''' </summary>
        Private extraInfo1 As String
        Private extraInfo2 As String
        Private extraInfo3 As String
        Private spareText1 As String
        Private spareText2 As String
        Private spareNumber As Short
        Private customerName As String
        Private companyName As String
        Private customerDetails As String
        Private expiryDateText As String
        Private spareText3 As String
        Private activationCodeText As String
        Private registrationText As String
        Private websiteAddress As String
        Private updateAddress As String
        Private releaseNotesText As String

        Public Delegate Sub ActivationCallback(ByVal activatedLicenseType As ActivationResult)
        Public Delegate Sub ActivatedHandler()
        Public Delegate Sub AppDataMovedHandler(ByVal oldAppDataPath As String, ByVal newAppDataPath As String)

        ''' <summary>
        ''' The getter has no body, so it always returns Nothing. The setter forwards to the
        ''' activation dialog and needs that dialog to still exist.
        ''' </summary>
        Public Property StatusText() As Object
            Get

            End Get
            Set(ByVal value As Object)
                activationDialog.Message = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by SetupHelpers.UserName, which InitializeDefaults presets.
        ''' </summary>
        Public Property ProductTitle() As Object
            Get
                ProductTitle = SetupHelpers.UserName
            End Get
            Set(ByVal value As Object)
                SetupHelpers.UserName = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by SetupHelpers.WorkFileName. An empty value is ignored, so the name cannot be
        ''' cleared through this property; the Object value is compared to "" through late binding.
        ''' </summary>
        Public Property ContactName() As Object
            Get
                ContactName = SetupHelpers.WorkFileName
            End Get
            Set(ByVal value As Object)
                If value <> "" Then
                    SetupHelpers.WorkFileName = value
                End If

            End Set
        End Property

        Public Property ContactPhone() As Object
            Get
                ContactPhone = SetupHelpers.ReportFileName
            End Get
            Set(ByVal value As Object)
                If value <> "" Then
                    SetupHelpers.ReportFileName = value
                End If

            End Set
        End Property

        ''' <summary>
        ''' Backed by SetupHelpers.CurrentStatus, which RunActivation reads to decide whether to
        ''' wrap the activation ID.
        ''' </summary>
        Public Property LicenseMode() As LicenseMode2
            Get
                LicenseMode = SetupHelpers.CurrentStatus
            End Get
            Set(ByVal value As LicenseMode2)
                SetupHelpers.CurrentStatus = value
            End Set
        End Property

        ''' <summary>
        ''' The guard tests the stored name, not the incoming value: the assignment happens only
        ''' while a name is already stored. Set this before SetDataFolder, since dataFilePath is
        ''' built from the name only there.
        ''' </summary>
        Public Property ProductSerial() As Object
            Get
                ProductSerial = SetupHelpers.SettingsFileName
            End Get
            Set(ByVal value As Object)
                If SetupHelpers.SettingsFileName <> "" Then
                    SetupHelpers.SettingsFileName = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' These write-only properties feed SetupHelpers.AppTitle, PackageName and PackageVersion.
        ''' ShowMessage reads AppTitle and PackageVersion for the title, and ShowRegistration passes
        ''' PackageName and PackageVersion as name and code.
        ''' </summary>
        Public WriteOnly Property ErrorMessage() As Object
            Set(ByVal value As Object)
                SetupHelpers.AppTitle = value
            End Set
        End Property

        Public WriteOnly Property SupportInfo() As Object
            Set(ByVal value As Object)
                SetupHelpers.PackageName = value
            End Set
        End Property

        Public WriteOnly Property SupportEmail() As Object
            Set(ByVal value As Object)
                SetupHelpers.PackageVersion = value
            End Set
        End Property

        Public ReadOnly Property Caption() As String
            Get
                Caption = captionText
            End Get
        End Property

        Public ReadOnly Property ProductCodeText() As String
            Get
                ProductCodeText = productCode
            End Get
        End Property

        Public ReadOnly Property ServerName() As String
            Get
                ServerName = serverNameText
            End Get
        End Property

        Public ReadOnly Property ServerPort() As String
            Get
                ServerPort = serverPortText
            End Get
        End Property

        ''' <summary>
        ''' Each read re-reads the data file and runs CheckEntries, which appends a new launch entry
        ''' through WriteLaunchEntry and updates RetryCount, so reading this property writes to
        ''' disk. The blocked-code and expiry checks below override any earlier True.
        ''' </summary>
        Public ReadOnly Property IsActivated() As Boolean
            Get
                Dim result As Boolean
                allowedCount = ReadDataFile()
                SetupHelpers.TimeoutSeconds = allowedCount
                If SetupHelpers.IsSilent = False Then
                    If CheckEntries() Then
                        If SetupHelpers.IsSilent = False Then
                            result = False
                        Else
                            result = True
                        End If
                    Else
                        result = False
                    End If
                Else
                    result = False
                End If

                ' Or evaluates both comparisons. Matching either cased form of the blocked code
                ' forces False, whatever the entry checks said.
                If productCode = PackedStringTable.BlockedCode() Or productCode = PackedStringTable.BlockedCodeLower() Then result = False

                ' An empty expiry date skips this check, so a license without expiry is judged
                ' only by its entries and code.
                If expiryDateText <> "" Then
                    If SetupHelpers.IsExpired(expiryDateText) = True Then
                        result = False
                    End If
                End If

                IsActivated = result
            End Get
        End Property

        Public ReadOnly Property Customer() As String
            Get
                Customer = customerName
            End Get
        End Property

        Public ReadOnly Property CustomerCompany() As String
            Get
                CustomerCompany = companyName
            End Get
        End Property

        Public ReadOnly Property CustomerInfo() As String
            Get
                CustomerInfo = customerDetails
            End Get
        End Property

        ''' <summary>
        ''' result starts False, so only a non-empty activation code that SetupHelpers.IsValid
        ''' accepts yields True. The blocked-code line can only confirm False.
        ''' </summary>
        Public ReadOnly Property IsTrialValid() As Boolean
            Get
                Dim result As Boolean

                If productCode = PackedStringTable.BlockedCode() Or productCode = PackedStringTable.BlockedCodeLower() Then result = False
                If activationCodeText <> "" Then
                    If SetupHelpers.IsValid(activationCodeText) = True Then
                        result = True
                    End If
                End If
                IsTrialValid = result
            End Get
        End Property

        Public ReadOnly Property RegistrationNumber() As String
            Get
                ' The first read of an empty value stores the default in the field, so later reads
                ' return that stored text.
                If registrationText = "" Then registrationText = PackedStringTable.DefaultRegistrationText()
                RegistrationNumber = registrationText
            End Get
        End Property

        Public ReadOnly Property ExpiryDate() As String
            Get
                ExpiryDate = expiryDateText
            End Get
        End Property

        Public ReadOnly Property WebsiteUrl() As String
            Get
                ' Same lazy default as RegistrationNumber: the field keeps the default once it has
                ' been read empty.
                If websiteAddress = "" Then websiteAddress = PackedStringTable.DefaultWebsiteText()
                WebsiteUrl = websiteAddress
            End Get
        End Property

        Public ReadOnly Property ActivationCode() As String
            Get
                ActivationCode = activationCodeText
            End Get
        End Property

        ''' <summary>
        ''' expiryDateText must convert to a date. The String is converted implicitly for
        ''' DateTime.Compare, and empty or unparsable text raises an error there.
        ''' </summary>
        Public Function GetDaysRemaining() As Short
            Dim compareResult As Integer = 0
            Dim daysLeft As Short
            compareResult = DateTime.Compare(Now, expiryDateText)
            ' A future expiry counts days through CalculateTimeLeft and adds one so the current
            ' partial day counts: if it reports 4, the method returns 5. An expiry at or before
            ' now returns 0.
            If compareResult < 0 Then
                SetupHelpers.CalculateTimeLeft(expiryDateText, PackedStringTable.DayInterval(), daysLeft, 0, 0, 0, 0)
                daysLeft += 1
            Else
                daysLeft = 0
            End If
            GetDaysRemaining = daysLeft
        End Function

        Public ReadOnly Property UpdateUrl() As String
            Get
                UpdateUrl = updateAddress
            End Get
        End Property
        Public ReadOnly Property ReleaseNotes() As String
            Get
                ReleaseNotes = releaseNotesText
            End Get
        End Property

        ''' <summary>
        ''' Forwards to SetupHelpers.LicenseKey; there is no getter.
        ''' </summary>
        Public WriteOnly Property DeviceId() As Object
            Set(ByVal value As Object)
                SetupHelpers.LicenseKey = value
            End Set
        End Property

        Public ReadOnly Property ContactEmail() As String
            Get
                ContactEmail = contactEmailAddress
            End Get
        End Property

        ''' <summary>
        ''' Enabled state and visibility move together. RunActivation validates a key only while
        ''' ActivateFullVersionButton is enabled, so passing False here also skips that validation
        ''' step.
        ''' </summary>
        Public Sub SetControlsState(ByVal enabled As Boolean)
            activationDialog.ActivateFullVersionButton.Enabled = enabled
            activationDialog.ActivateFullVersionButton.Visible = enabled
            activationDialog.ActivationIdLabel.Visible = enabled
        End Sub

        ''' <summary>
        ''' LastResult is read right after the modal dialog closes, before ExchangeProductData
        ''' refreshes the product fields using PackageName and PackageVersion as name and code.
        ''' </summary>
        Public Function ShowRegistration() As LicenseManager.ActivationResult
            registrationDialog = New RegistrationForm
            registrationDialog.ShowDialog()
            registrationDialog.Close()
            ShowRegistration = SetupHelpers.LastResult
            ExchangeProductData(3, PackedStringTable.ReadCommand(), SetupHelpers.WorkFolder, SetupHelpers.PackageName, SetupHelpers.PackageVersion)
        End Function

        ''' <summary>
        ''' Returns True only when every stored entry passes IsEntryValid and a new launch entry is
        ''' written. At 25000 entries it returns False at once, because the function value is never
        ''' set on that path.
        ''' </summary>
        Private Function CheckEntries() As Boolean
            If entryCount >= 25000 Then Exit Function
            ' With no history there is nothing to validate, so the first launch goes straight to
            ' writing. elapsedCount keeps its value (0 on a fresh instance), so RetryCount becomes
            ' 1.
            If entryCount = 0 Then GoTo WriteEntry
            Dim index As Short
            For index = 1 To entryCount
                ' One bad entry fails the whole check, and no new entry is written in that case.
                If IsEntryValid(entries(index)) = False Then GoTo Failed
            Next
            ' The elapsed count is taken from entries(1), the first entry in file order.
            SetupHelpers.CalculateTimeLeft(entries(1), PackedStringTable.EntryInterval(), elapsedCount, 0, 0, 0, 0)
WriteEntry:
            If Not WriteLaunchEntry() Then GoTo Failed
            ' Example: an elapsedCount of 6 gives a RetryCount of 7, which GetEntryOffset returns.
            SetupHelpers.RetryCount = elapsedCount + 1
            Return True
Failed:
            Return False
        End Function

        ''' <summary>
        ''' Appends one timestamp to the entry section of the data file through ReadWriteConfig.
        ''' Returns True on success; on an error it shows the message and falls out with False.
        ''' </summary>
        Private Function WriteLaunchEntry() As Boolean
            On Error GoTo ErrorHandler
            ' Month, day, hour, minute and second are padded by prefixing ZeroText and keeping the
            ' rightmost two characters; the year is written unpadded. EntryMarker leads the text
            ' so ReadDataFile can recognise the part, and EntrySuffix closes it.
            Dim timeStamp As String = PackedStringTable.EntryMarker() & Right(PackedStringTable.ZeroText() & DatePart(DateInterval.Month, Now), 2) & PackedStringTable.DateSeparator() & Right(PackedStringTable.ZeroText() & DatePart(DateInterval.Day, Now), 2) & PackedStringTable.DateSeparator() & DatePart(DateInterval.Year, Now) & PackedStringTable.SpaceText() & Right(PackedStringTable.ZeroText() & DatePart(DateInterval.Hour, Now), 2) & PackedStringTable.TimeSeparator() & Right(PackedStringTable.ZeroText() & DatePart(DateInterval.Minute, Now), 2) & PackedStringTable.TimeSeparator() & Right(PackedStringTable.ZeroText() & DatePart(DateInterval.Second, Now), 2) & PackedStringTable.EntrySuffix()
            Dim command As String = PackedStringTable.WriteCommand()
            Dim section As String = PackedStringTable.EntrySection()
            Dim filePath As String = dataFilePath
            Dim keyOne As String = ""
            Dim keyTwo As String = ""
            Dim value1 As String = ""
            Dim value2 As String = ""
            Dim value3 As String = ""
            Dim value4 As String = ""
            Dim value5 As String = ""
            Dim value6 As String = ""
            Dim value7 As String = ""
            Dim value8 As String = ""
            Dim numberValue As Short = 0
            Dim text1 As String = ""
            Dim text2 As String = ""
            Dim text3 As String = ""
            Dim text4 As String = ""
            Dim text5 As String = ""
            Dim text6 As String = ""
            Dim text7 As String = ""
            Dim text8 As String = ""
            Dim text9 As String = ""
            Dim text10 As String = ""
            Dim text11 As String = ""
            Dim text12 As String = ""
            Dim text13 As String = ""
            ' Arguments are positional. The timestamp sits in the slot where ExchangeProductData
            ' receives its first info field, and every other slot is an empty placeholder.
            SetupHelpers.ReadWriteConfig(command, section, filePath, keyOne, keyTwo, timeStamp, value1, value2, value3, value4, value5, value6, value7, value8, numberValue, text1, text2, text3, text4, text5, text6, text7, text8, text9, text10, text11, text12, text13)
            Return True

ErrorHandler:
            MsgBox(Err.Description, MsgBoxStyle.Information, SetupHelpers.AppTitle & PackedStringTable.WriteErrorCaption())
        End Function

        ''' <summary>
        ''' Reads the data file line by line and decrypts each line separately, unlike ReadDataFile,
        ''' which decrypts the joined text. Returns False when the file is missing, and adds to
        ''' entries without resetting entryCount.
        ''' </summary>
        Private Function ReadEntries() As Boolean
            Dim lineText As String
            Dim decodedText As String
            On Error GoTo ErrorHandler

            If System.IO.File.Exists(dataFilePath) = False Then Exit Function
            FileSystem.FileOpen(1, dataFilePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

ReadNextLine:
            If FileSystem.EOF(1) Then GoTo EndOfFile

            lineText = FileSystem.LineInput(1)
            decodedText = SetupHelpers.EncryptOrDecrypt(1, lineText)

            ' And between a Boolean and the InStr position works bitwise. True has all bits set,
            ' so any non-zero position keeps the test true.
            If (decodedText <> "" And InStr(decodedText, PackedStringTable.LineMarker())) Then
                ' Keeps 22 characters starting at position 9, skipping the eight before them.
                decodedText = Mid(decodedText, 9, 22)
                entryCount = entryCount + 1
                ReDim Preserve entries(entryCount)
                entries(entryCount) = decodedText
            End If
            lineText = ""
            decodedText = ""
            GoTo ReadNextLine

EndOfFile:
            FileSystem.FileClose(1)

            Return True
ErrorHandler:
            ' Falls off the end after the message, so an error returns False.
            MsgBox(Err.Description, MsgBoxStyle.Information, SetupHelpers.AppTitle & PackedStringTable.ReadErrorCaption())

        End Function

        Private Function IsEntryValid(ByVal entryText As String) As Boolean
            Dim diffDays As Short
            Dim diffSeconds As Integer
            Dim diffTotal As Integer
            Dim diffHours As Short
            Dim diffMinutes As Short
            ' CalculateTimeLeft splits the gap between the entry and the EntryInterval reference
            ' into days, hours, minutes, seconds and a total. The checks below judge the entry on
            ' those parts.
            SetupHelpers.CalculateTimeLeft(entryText, PackedStringTable.EntryInterval(), diffDays, diffHours, diffMinutes, diffSeconds, diffTotal)

            ' Example with allowedCount 30: days 3, hours 0, minutes 0 passes. Days 30 fails here,
            ' and negative days pass this line but match neither branch below, so they fail.
            If diffDays < allowedCount And diffHours < 2 And diffMinutes < 2 Then
                ' Positive day counts accept an hour offset of 0 with minutes 0, or an hour offset
                ' of ±1 with minutes 0 or ±1. Negative minutes are allowed only in the last
                ' pattern.
                If ((diffDays > 0 And diffHours = 0 And diffMinutes = 0) Or (diffDays > 0 And Math.Abs(diffHours) = 1 And diffMinutes = 0)) Or (diffDays > 0 And Math.Abs(diffHours) = 1 And Math.Abs(diffMinutes) = 1) Then
                    IsEntryValid = True
                ElseIf diffDays = 0 And diffHours = 0 And diffMinutes = 0 AndAlso (diffSeconds > 0 Or (diffSeconds = 0 And diffTotal >= 0)) Then
                    IsEntryValid = True
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns the Windows system directory with a trailing PathSeparator. The buffer holds 145
        ''' characters, and the returned length trims off the null padding.
        ''' </summary>
        Private Function GetSystemFolder() As String
            Dim buffer As String
            Dim length As Integer

            buffer = New String(vbNullChar, 145)
            length = GetSystemDirectory(buffer, 145)
            buffer = Left(buffer, length)

            If Right(buffer, 1) <> PackedStringTable.PathSeparator() Then
                GetSystemFolder = buffer & PackedStringTable.PathSeparator()
            Else
                GetSystemFolder = buffer
            End If
        End Function

        ''' <summary>
        ''' Runs in three stages: optionally validate the key through Validator, then read the data
        ''' file and check launch entries, then loop over the activation dialog until a branch
        ''' exits. Afterwards it closes the dialog and refreshes product data. Any final result
        ''' other than Success is replaced by the NotActivated state from ParseState.
        ''' </summary>
        Public Function RunActivation(ByVal licenseName As String, _
        ByVal licenseCode As String, ByVal displayMode As Short) As LicenseManager.ActivationResult
            Dim statusCode As Short
            Dim checker As Validator
            If activationDialog.ActivateFullVersionButton.Enabled = True Then
                checker = New Validator
                checker.SetTargetPath(SetupHelpers.BaseFolder)
                ' Refreshes the product fields, including productCode, with the supplied name and
                ' code before the status code is read. This way ParseState below sees the current
                ' code.
                ExchangeProductData(3, PackedStringTable.ReadCommand(), SetupHelpers.WorkFolder, licenseName, licenseCode)
                statusCode = checker.ReadStatusCode(licenseName, licenseCode)
                ' Codes 3 to 6 end with InvalidKey after closing the dialog and showing the
                ' matching message. The jump to Finish skips the final product-data refresh.
                If statusCode = 3 Or statusCode = 4 Or statusCode = 5 Or statusCode = 6 Then
                    RunActivation = ActivationResult.InvalidKey
                    checker = Nothing
                    activationDialog.Close()
                    activationDialog = Nothing
                    Select Case statusCode
                        Case 3
                            MsgBox(PackedStringTable.CodeThreeMessage(), MsgBoxStyle.Critical, SetupHelpers.AppTitle)
                        Case 4
                            MsgBox(PackedStringTable.CodeFourMessage(), MsgBoxStyle.Critical, SetupHelpers.AppTitle)
                        Case 5
                            MsgBox(PackedStringTable.CodeFiveMessage(), MsgBoxStyle.Critical, SetupHelpers.AppTitle)
                        Case 6
                            MsgBox(PackedStringTable.CodeSixMessage(), MsgBoxStyle.Critical, SetupHelpers.AppTitle)
                    End Select
                    GoTo Finish
                End If
                SetupHelpers.CurrentProductCode = productCode
                ' Code 2 returns the Rejected state for the current product code and also bypasses
                ' the rest.
                If statusCode = 2 Then
                    RunActivation = SetupHelpers.ParseState(productCode, SetupHelpers.SetupState.Rejected)
                    checker = Nothing
                    activationDialog.Close()
                    activationDialog = Nothing
                    GoTo Finish
                End If
                ' Code 0 resets the validator's session state for this name and code before the
                ' output value is read.
                If statusCode = 0 Then
                    checker.SetTargetPath(SetupHelpers.BaseFolder)
                    checker.ResetSessionState(licenseName, licenseCode)
                End If
                SetupHelpers.DestinationFolder = checker.ReadOutputValue(licenseName, licenseCode)

                'If name and code are separated by tabulator then when activation code is copied/pasted there might be a leading or trailing character (the leading and trailing tabulator is ignored when pasting in an application)

                If SetupHelpers.CurrentStatus = LicenseManager.LicenseMode2.Wrapped Then
                    ' Example: "ABCD" becomes "AABCDD". An empty value stays empty, since Left and
                    ' Right of "" return "".
                    Dim leadingChar = ""
                    Dim trailingChar = ""
                    Dim wrappedValue = ""

                    leadingChar = Left(SetupHelpers.DestinationFolder, 1)
                    trailingChar = Right(SetupHelpers.DestinationFolder, 1)

                    wrappedValue = leadingChar + SetupHelpers.DestinationFolder + trailingChar


                    SetupHelpers.DestinationFolder = wrappedValue

                End If

                checker = Nothing
            End If
            ' The limit is read again here, so IsEntryValid uses the file's current value.
            allowedCount = ReadDataFile()
            SetupHelpers.TimeoutSeconds = allowedCount
            If isUnlocked = False Then
                ' When CheckEntries passes, the trial is still within its limits, and the dialog
                ' loop below runs until a branch exits or UseBackup becomes True.
                If CheckEntries() Then

                    Do While SetupHelpers.UseBackup = False
                        If statusMessage <> "" Then
                            SetStatus(statusMessage)
                        End If
                        ' Each pass appends the ID to the label's current text.
                        activationDialog.ActivationIdLabel.Text = activationDialog.ActivationIdLabel.Text + SetupHelpers.DestinationFolder
                        activationDialog.ActivationIdTextBox.Text = SetupHelpers.DestinationFolder
                        SetupHelpers.ShowProgress = False
                        activationDialog.Text = SetupHelpers.AppTitle
                        ' A displayMode of 0 shows the dialog modally. Any other value skips
                        ' showing it and uses the OK button state as the ShowProgress outcome.
                        If displayMode = 0 Then
                            activationDialog.ShowDialog()
                        Else
                            If activationDialog.OkButton.Enabled Then
                                SetupHelpers.ShowProgress = True
                            Else
                                SetupHelpers.ShowProgress = False
                            End If
                        End If
                        ' The outcomes are as follows. ShowProgress alone means the user went on
                        ' without activating. UseBackup alone asks Validator.pbwfcZ to confirm the
                        ' key against BaseFolder. Any other combination ends as NotActivated.
                        If SetupHelpers.ShowProgress = True And SetupHelpers.UseBackup = False Then
                            RunActivation = SetupHelpers.ParseState(productCode, SetupHelpers.SetupState.NotActivated)
                            Exit Do
                        ElseIf SetupHelpers.ShowProgress = False And SetupHelpers.UseBackup = True Then
                            Dim firstChecker As Object = New Validator
                            If Not firstChecker.pbwfcZ(licenseName, licenseCode, SetupHelpers.BaseFolder) Then
                                RunActivation = SetupHelpers.ParseState(productCode, SetupHelpers.SetupState.Rejected)
                                Exit Do
                            Else
                                RunActivation = ActivationResult.Success
                                SetupHelpers.UseBackup = False
                            End If
                        Else
                            RunActivation = SetupHelpers.ParseState(productCode, SetupHelpers.SetupState.NotActivated)
                            Exit Do
                        End If
                    Loop
                Else
                    ' The entry checks failed. Setting IsSilent makes IsActivated return False
                    ' until LoadProductInfo clears it again.
                    SetupHelpers.IsSilent = True
                    Do While SetupHelpers.UseBackup = False
                        If statusMessage <> "" Then
                            SetStatus(statusMessage)
                        End If
                        activationDialog.ActivationIdLabel.Text = activationDialog.ActivationIdLabel.Text + SetupHelpers.DestinationFolder
                        activationDialog.ActivationIdTextBox.Text = SetupHelpers.DestinationFolder

                        ' A fresh ActivationForm replaces the current one on each pass. Mode 0
                        ' shows it modally; otherwise Show returns before the user acts.
                        activationDialog = New ActivationForm

                        If displayMode = 0 Then
                            activationDialog.ShowDialog()
                        Else
                            activationDialog.Show()
                        End If
                        ' Only UseBackup without ShowProgress leads to the pbwfcZ check. Every
                        ' other state exits as NotActivated.
                        If SetupHelpers.ShowProgress = False And SetupHelpers.UseBackup = True Then
                            Dim secondChecker As Object = New Validator
                            If Not secondChecker.pbwfcZ(licenseName, licenseCode, SetupHelpers.BaseFolder) Then
                                RunActivation = SetupHelpers.ParseState(productCode, SetupHelpers.SetupState.Rejected)
                                Exit Do
                            End If
                            RunActivation = ActivationResult.Success
                            SetupHelpers.UseBackup = False
                        Else
                            RunActivation = SetupHelpers.ParseState(productCode, SetupHelpers.SetupState.NotActivated)
                            Exit Do
                        End If
                    Loop
                End If
            Else
                ' An unlocked data file skips all checks and dialogs here.
                RunActivation = SetupHelpers.ParseState(productCode, SetupHelpers.SetupState.NotActivated)
            End If
            ' Once the dialog is closed and released here, the dialog-based members of this class
            ' cannot be used on this instance.
            activationDialog.Close()
            activationDialog = Nothing
            ExchangeProductData(3, PackedStringTable.ReadCommand(), SetupHelpers.WorkFolder, licenseName, licenseCode)
            ' The empty Then branch keeps Success; every other result is normalised.
            If RunActivation = ActivationResult.Success Then
            Else
                RunActivation = SetupHelpers.ParseState(productCode, SetupHelpers.SetupState.NotActivated)
            End If
Finish:
        End Function

        Private Sub SetShowProgress(ByVal showProgress As Boolean)
            SetupHelpers.ShowProgress = showProgress
        End Sub

        ''' <summary>
        ''' With spaced set, SpaceText precedes each character, and the final Trim removes the
        ''' leading one.
        ''' </summary>
        Public Sub ShowMessage(ByVal text As String, Optional ByRef spaced As Boolean = False)

            activationDialog.TitleOneLabel.Text = ""
            If spaced = True Then
                Dim index As Short
                For index = 1 To Len(text)
                    activationDialog.TitleOneLabel.Text = activationDialog.TitleOneLabel.Text + PackedStringTable.SpaceText() + Mid(text, index, 1)
                Next
            Else
                activationDialog.TitleOneLabel.Text = text
            End If
            ' When both AppTitle and PackageVersion are set, the title is rebuilt from them and
            ' the text argument is discarded, though headerText may still record it.
            If SetupHelpers.AppTitle <> "" And SetupHelpers.PackageVersion <> "" Then
                activationDialog.TitleOneLabel.Text = SetupHelpers.AppTitle & PackedStringTable.TitleSeparator() & SetupHelpers.PackageVersion
            End If
            If headerText = "" Then headerText = text
            activationDialog.TitleOneLabel.Text = Trim(activationDialog.TitleOneLabel.Text)
            ' Labels two and three copy label one after it is trimmed.
            activationDialog.TitleTwoLabel.Text = Trim(activationDialog.TitleOneLabel.Text)
            activationDialog.TitleThreeLabel.Text = Trim(activationDialog.TitleOneLabel.Text)
        End Sub

        Private Sub Unlock()
            isUnlocked = True
        End Sub


        ''' <summary>
        ''' Returns the limit value from the data file. It returns 0 when the file is missing, has
        ''' no limit part, or raises an error before a limit is read. As side effects it sets
        ''' isUnlocked, AllowOverwrite, headerText and entries, and appends to entries without
        ''' resetting entryCount.
        ''' </summary>
        Private Function ReadDataFile() As Short
            On Error GoTo ErrorHandler

            Dim index As Short
            Dim fileText As String
            Dim partText As String
            fileText = ""
            partText = ""
            allowOverwriteFlag = False
            SetupHelpers.AllowOverwrite = False

            ' A missing file returns 0, with AllowOverwrite left False.
            If System.IO.File.Exists(dataFilePath) = False Then Exit Function

            Dim lineText As String = ""
            Dim decodedText As String = ""
            Dim closeNumber As Integer = 0

            FileSystem.FileClose(closeNumber)
            FileSystem.FileOpen(1, dataFilePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

ReadNextLine:

            If FileSystem.EOF(1) Then GoTo EndOfFile

            lineText = FileSystem.LineInput(1)
            ' Lines are joined with no separator before decryption, so the encrypted text is
            ' handled as one block across line breaks.
            fileText = fileText + lineText
            lineText = ""
            GoTo ReadNextLine
EndOfFile:

            FileSystem.FileClose(1)

            decodedText = SetupHelpers.EncryptOrDecrypt(1, fileText)
            Dim parts() As String
            ' Each part is tested against the markers in order and the first match wins, so a part
            ' holding several markers is handled only by the earliest check.
            parts = Split(decodedText, SetupHelpers.FieldSeparator)
            For index = LBound(parts) To UBound(parts)
                partText = parts(index)

                If InStr(partText, PackedStringTable.UnlockMarker()) Then
                    ' Mid(text, 13, Len - 13) drops the first 12 characters and the last one; for
                    ' a 20-character part this leaves characters 13 to 19. Finding the marker is
                    ' what unlocks; the remainder is not used.
                    partText = Mid(partText, 13, Len(partText) - 13)
                    Unlock()
                ElseIf InStr(partText, PackedStringTable.LimitMarker()) Then
                    ' The same pattern drops 20 leading characters and the last one. A non-numeric
                    ' remainder makes CShort raise an error, sending control to the silent
                    ' handler, so the result keeps any earlier limit or 0 and AllowOverwrite stays
                    ' False.
                    partText = Mid(partText, 21, Len(partText) - 21)
                    If LCase(partText) = PackedStringTable.UnlimitedValue() Then
                        isUnlocked = True
                    Else
                        If partText <> "" Then
                            ReadDataFile = CShort(partText)
                        End If
                    End If
                    ' A limit part, numeric or unlimited, allows overwriting. A later no-limit
                    ' part turns it off again, so the last such marker seen decides.
                    allowOverwriteFlag = True
                ElseIf InStr(partText, PackedStringTable.NoLimitMarker()) Then
                    allowOverwriteFlag = False
                ElseIf InStr(partText, PackedStringTable.HeaderMarker()) Then
                    partText = Mid(partText, 16, Len(partText) - 16)
                    ' Only the first header found is kept, and only if ShowMessage has not already
                    ' set headerText.
                    If partText <> "" And headerText = "" Then headerText = Trim(partText)
                ElseIf InStr(partText, PackedStringTable.EntryMarker()) And entryCount < 25000 Then
                    entryCount = entryCount + 1
                    ReDim Preserve entries(entryCount)
                    entries(entryCount) = Mid(partText, 9, Len(partText) - 9)
                End If
                partText = ""
            Next
            SetupHelpers.AllowOverwrite = allowOverwriteFlag

            Exit Function

' Errors end the function without any message.
ErrorHandler:

        End Function

        Public Sub SetStatus(ByVal text As String)

            If text <> "" Then
                activationDialog.CopyrightLabel.Text = text
            End If
            If statusMessage = "" Then
                statusMessage = text
            End If

            If text = "" Then
                SetupHelpers.ProductCode = PackedStringTable.DefaultProductCode()
            Else
                SetupHelpers.ProductCode = text
            End If
        End Sub

        ''' <summary>
        ''' TimeoutSeconds holds either the limit from the last ReadDataFile or the count from the
        ''' last product-data refresh, whichever ran later.
        ''' </summary>
        Public Function GetEntryTotal() As Short

            GetEntryTotal = SetupHelpers.TimeoutSeconds
        End Function

        Public Function GetEntryOffset() As Short
            GetEntryOffset = SetupHelpers.RetryCount
        End Function

        Public Function GetOwner() As String
            GetOwner = ownerName
        End Function

        ''' <summary>
        ''' SettingsFileName must be set before this call, because the path is built from it only
        ''' here. The SourceFolder suffix depends on whether the folder already ends in
        ''' PathSeparator.
        ''' </summary>
        Public Sub SetDataFolder(ByVal folder As String)
            If folder = "" Then Exit Sub

            If Right(folder, 1) <> PackedStringTable.PathSeparator() Then
                dataFilePath = folder & PackedStringTable.PathSeparator() & SetupHelpers.SettingsFileName
                SetupHelpers.SourceFolder = folder & PackedStringTable.SourceFolderSuffix()
            Else
                dataFilePath = folder & SetupHelpers.SettingsFileName
                SetupHelpers.SourceFolder = folder & PackedStringTable.SourceFolderName()
            End If
            SetupHelpers.BaseFolder = folder
        End Sub

        ''' <summary>
        ''' New applies these defaults once; later property sets replace them.
        ''' </summary>
        Private Sub InitializeDefaults()
            SetupHelpers.UseBackup = False
            SetupHelpers.UserName = PackedStringTable.DefaultUserName()
            SetupHelpers.WorkFileName = PackedStringTable.DefaultWorkFileName()
            SetupHelpers.ReportFileName = PackedStringTable.DefaultReportFileName()
            SetupHelpers.SettingsFileName = PackedStringTable.DefaultSettingsFileName()
            SetupHelpers.CurrentStatus = LicenseMode2.Plain
        End Sub

        Public Sub New()
            MyBase.New()
            ' The dialog exists from construction, so the status and title members can be used
            ' before RunActivation.
            activationDialog = New ActivationForm
            InitializeDefaults()
        End Sub

        ''' <summary>
        ''' Reads the product section for the given name and code through ReadWriteConfig. Modes 1
        ''' and 2 hand a subset back through the ByRef arguments; any other mode stores everything
        ''' in fields and TimeoutSeconds. The function value is never assigned, so it is always 0.
        ''' </summary>
        Private Function ExchangeProductData(ByVal mode As Short, ByVal command As String, ByVal folder As String, ByVal licenseName As String, ByVal licenseCode As String, Optional ByRef firstValue As String = "", Optional ByRef secondValue As String = "", Optional ByRef thirdValue As String = "", Optional ByRef codeValue As String = "", Optional ByRef countValue As Short = 0, Optional ByRef extraValue As String = "") As Short

            On Error GoTo ErrorHandler
            Dim infoA As String = ""
            Dim infoB As String = ""
            Dim firstText As String = ""
            Dim infoC As String = ""
            Dim secondText As String = ""
            Dim thirdText As String = ""
            Dim codeText As String = ""
            Dim serverText As String = ""
            Dim portText As String = ""
            Dim countNumber As Short
            Dim customerText As String = ""
            Dim captionValue As String = ""
            Dim companyText As String = ""
            Dim ownerText As String = ""
            Dim detailsText As String = ""
            Dim expiryText As String = ""
            Dim extraText As String = ""
            Dim activationText As String = ""
            Dim registrationValue As String = ""
            Dim websiteText As String = ""
            Dim updateText As String = ""
            Dim notesText As String = ""
            Dim emailText As String = ""
            ' The argument order must match ReadWriteConfig's parameters, because the locals
            ' receive their values by position.
            SetupHelpers.ReadWriteConfig(command, PackedStringTable.ProductSection(), folder, licenseName, licenseCode, infoA, infoB, firstText, infoC, secondText, thirdText, codeText, serverText, portText, countNumber, customerText, captionValue, companyText, ownerText, detailsText, expiryText, extraText, activationText, registrationValue, websiteText, updateText, notesText, emailText)
            If mode = 1 Or mode = 2 Then
                firstValue = firstText
                secondValue = secondText
                thirdValue = thirdText
                codeValue = codeText
                extraValue = extraText
                countValue = countNumber
            Else
                extraInfo1 = infoA
                extraInfo2 = infoB
                extraInfo3 = infoC
                productCode = codeText
                serverNameText = serverText
                serverPortText = portText
                SetupHelpers.TimeoutSeconds = countNumber
                customerName = customerText
                captionText = captionValue
                companyName = companyText
                ownerName = ownerText
                customerDetails = detailsText
                expiryDateText = expiryText
                extraValue = extraText
                activationCodeText = activationText
                registrationText = registrationValue
                websiteAddress = websiteText
                updateAddress = updateText
                releaseNotesText = notesText
                contactEmailAddress = emailText
            End If

' Normal completion also falls into this label. Err.Number is 0 then, so the function simply ends.
ErrorHandler:  If Err.Number > 0 Then Exit Function

        End Function

        ''' <summary>
        ''' Passes empty depreciation dates, no deactivation hiding and no handlers to LicenseForm.
        ''' </summary>
        Public Sub ShowAboutDialog(ByVal ownerWindow As Object, ByVal showDetails As Boolean, ByVal extraData As Object, ByVal headerValue As String, ByVal footerValue As String)
            Dim aboutForm As New LicenseDialogs.LicenseForm(Me, showDetails, extraData, headerValue, footerValue, "", "", False, Nothing, Nothing)
            aboutForm.ShowDialog(ownerWindow)
            aboutForm = Nothing

        End Sub

        Public Sub ShowAboutDialog(ByVal ownerWindow As Object, ByVal showDetails As Boolean, ByVal extraData As Object, ByVal headerValue As String, ByVal footerValue As String, ByVal DepreciationFromWhichDateSSC As String, ByVal DepreciationToWhichDateSSC As String, ByVal ConcealDeactivation As Boolean, ByVal dataMovedHandler As AppDataMovedHandler, ByVal activationHandler As ActivationCallback)
            Dim aboutForm As New LicenseDialogs.LicenseForm(Me, showDetails, extraData, headerValue, footerValue, DepreciationFromWhichDateSSC, DepreciationToWhichDateSSC, ConcealDeactivation, dataMovedHandler, activationHandler)
            aboutForm.ShowDialog(ownerWindow)
            aboutForm = Nothing

        End Sub

        ''' <summary>
        ''' This is the public counterpart of ExchangeProductData, with the same arguments and field
        ''' mapping. Its storing branch also clears IsSilent and resets the entry and elapsed
        ''' counts, so the next check starts with no history until the file is read again.
        ''' </summary>
        Public Sub LoadProductInfo(ByVal mode As Short, ByVal command As String, ByVal folder As String, ByVal licenseName As String, ByVal licenseCode As String, Optional ByRef firstValue As String = "", Optional ByRef secondValue As String = "", Optional ByRef thirdValue As String = "", Optional ByRef codeValue As String = "", Optional ByRef countValue As Short = 0, Optional ByRef extraValue As String = "")

            On Error GoTo ErrorHandler

            Dim infoA As String = ""
            Dim infoB As String = ""
            Dim firstText As String = ""
            Dim infoC As String = ""
            Dim secondText As String = ""
            Dim thirdText As String = ""
            Dim codeText As String = ""
            Dim serverText As String = ""
            Dim portText As String = ""
            Dim countNumber As Short
            Dim customerText As String = ""
            Dim captionValue As String = ""
            Dim companyText As String = ""
            Dim ownerText As String = ""
            Dim detailsText As String = ""
            Dim expiryText As String = ""
            Dim extraText As String = ""
            Dim activationText As String = ""
            Dim registrationValue As String = ""
            Dim websiteText As String = ""
            Dim updateText As String = ""
            Dim notesText As String = ""
            Dim emailText As String = ""

            SetupHelpers.ReadWriteConfig(command, PackedStringTable.ProductSection(), folder, licenseName, licenseCode, infoA, infoB, firstText, infoC, secondText, thirdText, codeText, serverText, portText, countNumber, customerText, captionValue, companyText, ownerText, detailsText, expiryText, extraText, activationText, registrationValue, websiteText, updateText, notesText, emailText)
            If mode = 1 Or mode = 2 Then
                firstValue = firstText
                secondValue = secondText
                thirdValue = thirdText
                codeValue = codeText
                extraValue = extraText
                countValue = countNumber
            Else
                extraInfo1 = infoA
                extraInfo2 = infoB
                extraInfo3 = infoC
                productCode = codeText
                serverNameText = serverText
                serverPortText = portText
                SetupHelpers.TimeoutSeconds = countNumber
                customerName = customerText
                captionText = captionValue
                companyName = companyText
                ownerName = ownerText
                customerDetails = detailsText
                expiryDateText = expiryText
                extraValue = extraText
                activationCodeText = activationText
                registrationText = registrationValue
                websiteAddress = websiteText
                updateAddress = updateText
                releaseNotesText = notesText
                contactEmailAddress = emailText

                SetupHelpers.IsSilent = False

                'Anmeldedaten löschen
                entryCount = 0
                elapsedCount = 0
            End If

ErrorHandler:  If Err.Number > 0 Then Exit Sub

        End Sub

        ''' <summary>
        ''' Event handlers run first. Then the SetupHelpers progress callback receives LastResult,
        ''' if one is registered.
        ''' </summary>
        Public Sub RaiseActivated()
            RaiseEvent Activated()
            If SetupHelpers.ProgressCallbackHandler IsNot Nothing Then SetupHelpers.ProgressCallbackHandler(SetupHelpers.LastResult)
        End Sub
    End Class
End Namespace
