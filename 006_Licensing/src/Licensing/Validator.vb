Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Licensing
Public Class Validator

    ''' <summary>
    ''' Holds extra detail that ShowMessage appends after the message text. Several methods
    ''' overwrite it: ResetSessionState, ReadOutputValue and RunCheckDialog clear it before showing
    ''' a message, while the two conversion helpers set it on every exit.
    ''' </summary>
    Private errorText As String 'will contain error messages

    ''' <summary>
    ''' Returns a status code. 4 means the stored format mark is empty, 5 means the stored user is
    ''' empty or differs from userName, and 6 means the product code is empty or the key's first
    ''' segment differs from it. Otherwise it returns 2 for either special format mark, or 0, 1 or 2
    ''' depending on the stored license type.
    ''' </summary>
    Public Function ReadStatusCode(ByVal userName As String, ByVal licenseKey As String) As Short
        ' Rebuilds SetupHelpers.WorkFolder and ReportFilePath from BaseFolder, so the read below
        ' uses the current file location.
        SetTargetPath(SetupHelpers.BaseFolder)

        ' Any runtime error jumps to the security label, which turns it into status 0.
        On Error GoTo security

        Dim licenseType As String = ""
        Dim formatMark As String = ""
        Dim registeredUser As String = ""
        Dim parts
        Dim productCode As String = ""

        ' The checks below read licenseType, registeredUser, productCode and formatMark after this
        ' call, so they depend on the read action filling those arguments.
        SetupHelpers.ReadWriteConfig(PackedStringTable.AppSection(), PackedStringTable.ReadAction(), SetupHelpers.WorkFolder, userName, licenseKey, "", licenseType, registeredUser, "", productCode, "", formatMark, "", "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "")

        If formatMark <> "" Then
            If registeredUser <> "" Then
                If userName = registeredUser Then
                    If productCode <> "" Then
                        'Licence format is OK, but Hmm... Is this Licence..
                        parts = Split(licenseKey, PackedStringTable.KeySeparator())
                        ' Split always yields at least one element, so parts(0) is safe to read
                        ' here. Example: a key whose text before the first separator equals
                        ' productCode passes the next check.
                        If UBound(parts) >= 0 Then
                            If parts(0) = productCode Then
                                If formatMark = PackedStringTable.FormatMarkA() Or formatMark = PackedStringTable.FormatMarkB() Then
                                    ReadStatusCode = 2
                                Else
                                    ' The license type is compared in lower case. If it matches
                                    ' none of the three types, no branch assigns a value and the
                                    ' function keeps its default of 0.
                                    If LCase$(licenseType) = PackedStringTable.LicenseType0() Then
                                        ReadStatusCode = 0
                                    ElseIf LCase$(licenseType) = PackedStringTable.LicenseType1() Then
                                        ReadStatusCode = 1
                                    ElseIf LCase$(licenseType) = PackedStringTable.LicenseType2() Then
                                        ReadStatusCode = 2
                                    End If
                                End If
                            Else
                                'Registration is not this PC
                                ReadStatusCode = 6
                            End If
                        End If
                    Else
                        ' Registration is not THIS PRODUCT
                        ReadStatusCode = 6
                    End If
                Else
                    'User name violates
                    ReadStatusCode = 5
                End If
            Else
                'Company does not match
                ReadStatusCode = 5
            End If
        Else
            'Format is violated
            ReadStatusCode = 4
        End If

' Normal flow also falls through this label, where Err.Number is 0 and the code already chosen is
' kept.
security:

        If Err.Number > 0 Then
            ReadStatusCode = 0
        Else
            'Everything is Fine
        End If
    End Function

    ''' <summary>
    ''' Clears the stored record, passing the machine name taken from the environment, then writes
    ''' FieldValueA and FieldValueB back through the write action. It returns True when both calls
    ''' succeed; on any error it shows the activation-failed message and returns False.
    ''' </summary>
    Public Function ResetSessionState(ByVal userName As String, ByVal licenseKey As String) As Boolean

        On Error GoTo activate

        Dim machineName As String = Environ(PackedStringTable.EnvironmentVariableName())

        SetupHelpers.ReadWriteConfig(PackedStringTable.AppSection(), PackedStringTable.ClearAction(), SetupHelpers.WorkFolder, userName, licenseKey, "", "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", machineName, "", "", "", "", "", "")
        SetupHelpers.ReadWriteConfig(PackedStringTable.AppSection(), PackedStringTable.WriteAction(), SetupHelpers.WorkFolder, userName, licenseKey, PackedStringTable.FieldValueA(), PackedStringTable.FieldValueB(), "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "")
activate:
        ' errorText is cleared first, so the failure message is shown without any appended detail.
        errorText = ""
        If Err.Number > 0 Then
            ShowMessage(PackedStringTable.ActivationFailedMessage(), PackedStringTable.ActivationFailedTitle(), MsgBoxStyle.Critical)
            ResetSessionState = False
        Else
            'Everything is Fine
            ResetSessionState = True
        End If
    End Function

    ''' <summary>
    ''' Lowercases each character of text and appends the digit of whichever letter group contains
    ''' it. Characters that are in no group are dropped, so empty or unmatched input gives an empty
    ''' result.
    ''' </summary>
    Private Function ToKeypadDigits(ByVal text As String) As Object
        On Error GoTo Error_Renamed

        Dim i As Short
        Dim result As String = ""
        For i = 1 To Len(text)
            Select Case LCase$(Mid$(text, i, 1))
                Case PackedStringTable.DigitLetter4(), PackedStringTable.Group1Letter2(), PackedStringTable.Group1Letter3()
                    result = result & PackedStringTable.Group1Digit()
                Case PackedStringTable.DigitLetter5(), PackedStringTable.Group2Letter2(), PackedStringTable.DigitLetter3()
                    result = result & PackedStringTable.Group2Digit()
                Case PackedStringTable.DigitLetter6(), PackedStringTable.DigitLetter1(), PackedStringTable.Group3Letter3()
                    result = result & PackedStringTable.Group3Digit()
                Case PackedStringTable.DigitLetter9(), PackedStringTable.Group4Letter2(), PackedStringTable.Group4Letter3()
                    result = result & PackedStringTable.Group4Digit()
                Case PackedStringTable.DigitLetter0(), PackedStringTable.Group5Letter2(), PackedStringTable.DigitLetter2()
                    result = result & PackedStringTable.Group5Digit()
                Case PackedStringTable.DigitLetter7(), PackedStringTable.Group6Letter2(), PackedStringTable.Group6Letter3()
                    result = result & PackedStringTable.Group6Digit()
                Case PackedStringTable.DigitLetter8(), PackedStringTable.Group7Letter2()
                    result = result & PackedStringTable.Group7Digit()
                Case PackedStringTable.Group8Letter1(), PackedStringTable.Group8Letter2()
                    result = result & PackedStringTable.Group8Digit()
                Case PackedStringTable.Group9Letter1(), PackedStringTable.Group9Letter2()
                    result = result & PackedStringTable.Group9Digit()
                Case PackedStringTable.Group10Letter1(), PackedStringTable.Group10Letter2()
                    result = result & PackedStringTable.Group10Digit()
            End Select
        Next i
        ToKeypadDigits = result
' Reached on success as well as on error, so errorText is always set here. Only a real error
' replaces the result with an empty string.
Error_Renamed:
        errorText = PackedStringTable.LoadString1268Len48()
        If Err.Number > 0 Then ToKeypadDigits = ""
    End Function

    ''' <summary>
    ''' Derives the confirmation code from pid. It takes the characters at positions 1, 3, 5, 7 and
    ''' 9, turns them into keypad digits, maps each digit back to its letter, and joins the
    ''' character codes of those upper-cased letters. The result is then reordered.
    ''' </summary>
    Private Function ComputeConfirmationCode(ByVal pid As String) As String
        Dim i As Short
        Dim picked As String = ""
        Dim word As String
        Dim code As String
        Dim digits As Object
        Dim letters As String()
        ReDim letters(4)
        ' Mid returns an empty string past the end of pid, so a short pid simply contributes fewer
        ' letters. Example: "ABCDEFGHIJ" picks "ACEGI".
        letters(0) = VB.Mid(pid, 1, 1)
        letters(1) = VB.Mid(pid, 3, 1)
        letters(2) = VB.Mid(pid, 5, 1)
        letters(3) = VB.Mid(pid, 7, 1)
        letters(4) = VB.Mid(pid, 9, 1)

        picked = String.Concat(letters)

        digits = ToKeypadDigits(picked)

        On Error GoTo erro
        word = ""
        code = ""

        For i = 1 To Len(CStr(digits))

            ' CShort raises an error for any non-digit character, which jumps to erro and yields
            ' an empty result.
            Select Case CShort(Mid$(CStr(digits), i, 1))
                Case 0
                    word = word & PackedStringTable.DigitLetter0()
                Case 1
                    word = word & PackedStringTable.DigitLetter1()
                Case 2
                    word = word & PackedStringTable.DigitLetter2()
                Case 3
                    word = word & PackedStringTable.DigitLetter3()
                Case 4
                    word = word & PackedStringTable.DigitLetter4()
                Case 5
                    word = word & PackedStringTable.DigitLetter5()
                Case 6
                    word = word & PackedStringTable.DigitLetter6()
                Case 7
                    word = word & PackedStringTable.DigitLetter7()
                Case 8
                    word = word & PackedStringTable.DigitLetter8()
                Case 9
                    word = word & PackedStringTable.DigitLetter9()
            End Select

        Next i

        For i = 1 To Len(word)
            ' Asc gives the decimal character code, so each letter adds two or more digits. For
            ' example, "Q" adds "81".
            code = code & CStr(Asc(UCase$(Mid$(word, i, 1))))
        Next i

        ' Keeps the last digit first, followed by the digits between the first and last ones; the
        ' first and last positions are dropped from the middle. Example: "72658" becomes "8" &
        ' "265" = "8265". A code shorter than two characters makes Mid fail, which yields "".
        code = Right(code, 1) & Mid(code, 2, Len(code) - 2)

        ComputeConfirmationCode = code
erro:
        errorText = PackedStringTable.ConversionErrorMessage()
        If Err.Number > 0 Then ComputeConfirmationCode = ""

    End Function

    ''' <summary>
    ''' Reads the stored output value for this user and key through the read action. It returns ""
    ''' if the read raises an error.
    ''' </summary>
    Public Function ReadOutputValue(ByVal userName As String, ByVal licenseKey As String) As String
        On Error GoTo readEnd

        Dim value As String
        value = ""

        SetupHelpers.ReadWriteConfig(PackedStringTable.AppSection(), PackedStringTable.ReadAction(), SetupHelpers.WorkFolder, userName, licenseKey, "", "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", value, "", "", "", "", "", "")
readEnd:
        errorText = ""
        If Err.Number > 0 Then
            ReadOutputValue = ""
        Else
            ReadOutputValue = value
        End If
    End Function

    ''' <summary>
    ''' Appends errorText to the text, adding ErrorPrefix when errorText is non-empty. The prefixed
    ''' form is stored back into errorText. MsgBox then runs with the style and title chosen below,
    ''' and its result is returned as a Short.
    ''' </summary>
    Private Function ShowMessage(ByVal text As String, Optional ByRef title As String = "", Optional ByRef style As MsgBoxStyle = MsgBoxStyle.OkOnly) As Short
        If Len(errorText) > 0 Then
            errorText = PackedStringTable.ErrorPrefix() & errorText
        End If
        Dim result As Short
        If IsNothing(style) And IsNothing(title) Then
            result = CShort(MsgBox(text & errorText, MsgBoxStyle.OkOnly))
        ElseIf IsNothing(style) And Not IsNothing(title) Then
            result = CShort(MsgBox(text & errorText, MsgBoxStyle.OkOnly, title))
        ElseIf Not IsNothing(style) And IsNothing(title) Then
            result = CShort(MsgBox(text & errorText, style))
        Else
            result = CShort(MsgBox(text & errorText, style, title))
        End If
        ShowMessage = result
    End Function

    ''' <summary>
    ''' Points the work and report file paths at folder, inserting a separator before the file names
    ''' only when folder does not already end with one. An empty folder leaves all three shared
    ''' values unchanged.
    ''' </summary>
    Public Sub SetTargetPath(ByVal folder As String)
        If folder <> "" Then
            If Right(folder, 1) <> PackedStringTable.PathSeparator() Then
                SetupHelpers.WorkFolder = folder & PackedStringTable.PathSeparator() & SetupHelpers.WorkFileName
                SetupHelpers.ReportFilePath = folder & PackedStringTable.PathSeparator() & SetupHelpers.ReportFileName
            Else
                SetupHelpers.WorkFolder = folder & SetupHelpers.WorkFileName
                SetupHelpers.ReportFilePath = folder & SetupHelpers.ReportFileName
            End If
            SetupHelpers.BaseFolder = folder
        End If
    End Sub

    ''' <summary>
    ''' Sets the file paths, reads the stored status, and for license types 0 and 1 shows the
    ''' registration dialog with the stored value. It returns False when the confirmation matches
    ''' and the new state is written, or for type 2. It returns True when the dialog is cancelled,
    ''' the code mismatches or an error occurs.
    ''' </summary>
    Public Function RunCheckDialog(ByVal userName As String, ByVal licenseKey As String, ByVal folder As String) As Boolean
        Dim length As Integer
        SetTargetPath(folder)

        On Error GoTo checkEnd

        Dim dialog As New RegistrationForm
        Dim savedCode As String
        Dim status As String
        Dim buffer As String = Space(255)

        ' A missing work file raises error 100, which jumps to checkEnd and makes the result True.
        If System.IO.File.Exists(SetupHelpers.WorkFolder) Then
            SetupHelpers.ReadWriteConfig(PackedStringTable.AppSection(), PackedStringTable.ReadAction(), SetupHelpers.WorkFolder, userName, licenseKey, "", buffer, "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "")
        Else
            Error 100
        End If

        If length > 0 Then
            status = SetupHelpers.EncryptOrDecrypt(1, Left(buffer, length))
        Else
            Error 100
        End If

        If LCase(status) = PackedStringTable.LicenseType0() Then
            ' Type 0 resets the session first. RunCheckDialog is set to True here and stays so
            ' unless confirmation succeeds.
            ResetSessionState(userName, licenseKey)
            RunCheckDialog = True
            If SetupHelpers.CurrentStatus = LicenseManager.LicenseMode2.Wrapped Then
                savedCode = ReadOutputValue(userName, licenseKey)
                ' In Wrapped mode the label repeats the first and last characters around the saved
                ' value. Example: "ABC" is shown as "AABCC".
                dialog.PidLabel.Text = Left(savedCode, 1) & savedCode & Right(savedCode, 1)
            Else
                dialog.PidLabel.Text = ReadOutputValue(userName, licenseKey)
            End If
            dialog.ShowDialog()
            If SetupHelpers.DialogConfirmed Then
                ' The code computed from the stored value must equal SetupHelpers.ServerAddress.
                ' Only then is FieldValueC written with FieldValueA, or with FieldValueB in the
                ' type 1 branch.
                If ComputeConfirmationCode(ReadOutputValue(userName, licenseKey)) = SetupHelpers.ServerAddress Then
                    SetupHelpers.ReadWriteConfig(PackedStringTable.AppSection(), PackedStringTable.WriteAction(), SetupHelpers.WorkFolder, userName, licenseKey, PackedStringTable.FieldValueA(), PackedStringTable.FieldValueC(), "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "")
                    RunCheckDialog = False
                Else
                    errorText = ""
                    ShowMessage(PackedStringTable.MismatchMessage(), PackedStringTable.MismatchTitle(), MsgBoxStyle.Critical)
                    RunCheckDialog = True
                End If
            Else
                RunCheckDialog = True
            End If
        ElseIf LCase(status) = PackedStringTable.LicenseType1() Then
            If SetupHelpers.CurrentStatus = LicenseManager.LicenseMode2.Wrapped Then
                savedCode = ReadOutputValue(userName, licenseKey)
                dialog.PidLabel.Text = Left(savedCode, 1) & savedCode & Right(savedCode, 1)
            Else
                dialog.PidLabel.Text = ReadOutputValue(userName, licenseKey)
            End If
            dialog.ShowDialog()
            If SetupHelpers.DialogConfirmed Then
                If ComputeConfirmationCode(ReadOutputValue(userName, licenseKey)) = SetupHelpers.ServerAddress Then
                    SetupHelpers.ReadWriteConfig(PackedStringTable.AppSection(), PackedStringTable.WriteAction(), SetupHelpers.WorkFolder, userName, licenseKey, PackedStringTable.FieldValueB(), PackedStringTable.FieldValueC(), "", "", "", "", "", "", "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "")
                    RunCheckDialog = False
                Else
                    errorText = ""
                    ShowMessage(PackedStringTable.MismatchMessage(), PackedStringTable.MismatchTitle(), MsgBoxStyle.Critical)
                    RunCheckDialog = True
                End If
            Else
                RunCheckDialog = True
            End If
        ElseIf LCase(status) = PackedStringTable.LicenseType2() Then
            ' A status matching none of the three types assigns nothing, leaving the default
            ' False.
            RunCheckDialog = False
        End If
checkEnd:
        ' Runs on every exit path, including errors. Any error forces the result to True.
        dialog = Nothing
        If Err.Number > 0 Then RunCheckDialog = True
    End Function

End Class
End Namespace
