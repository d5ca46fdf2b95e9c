Namespace Licensing
    ' The engine's texts: captions, control names, markers, messages and the letters and digits of
    ' the confirmation code, each under the name the engine reads it by. Each is empty.
    Friend NotInheritable Class PackedStringTable
        ''' <summary>
        ''' Every text is a Shared function with no parameters, so callers call it each time they
        ''' need the text. SetupHelpers copies a few of them into ReadOnly fields when that module
        ''' is first used. It calls the action texts afresh on every ReadWriteConfig call.
        ''' </summary>
        Shared Function ActivationFailedMessage() As String
            Return ""
        End Function
        Shared Function ActivationFailedTitle() As String
            Return ""
        End Function
        Shared Function AppSection() As String
            Return ""
        End Function
        ''' <summary>
        ''' ParseState compares the product code with this text and with BlockedCodeLower. A match
        ''' on either gives ActivationResult.Blocked before the setup state is looked at, so it
        ''' outranks a Rejected state and the silent-mode choice between Expired and Retry.
        ''' </summary>
        Shared Function BlockedCode() As String
            Return ""
        End Function
        ''' <summary>
        ''' This is the second spelling that ParseState takes as blocked. The two comparisons are
        ''' joined with Or, so both run on every call, and a match on either one is enough.
        ''' </summary>
        Shared Function BlockedCodeLower() As String
            Return ""
        End Function
        ''' <summary>
        ''' ReadWriteConfig adds this to its action list after the reads and writes. It is neither a
        ''' read nor a write, so that method removes every line carrying the record's
        ''' section|name|key| tag before it stores the non-empty fields again. A clear with all
        ''' fields empty therefore leaves the record with no lines.
        ''' </summary>
        Shared Function ClearAction() As String
            Return ""
        End Function
        Shared Function CodeFiveMessage() As String
            Return ""
        End Function
        Shared Function CodeFourMessage() As String
            Return ""
        End Function
        Shared Function CodeSixMessage() As String
            Return ""
        End Function
        Shared Function CodeThreeMessage() As String
            Return ""
        End Function
        Shared Function ConversionErrorMessage() As String
            Return ""
        End Function
        Shared Function DateSeparator() As String
            Return ""
        End Function
        Shared Function DayInterval() As String
            Return ""
        End Function
        Shared Function DefaultProductCode() As String
            Return ""
        End Function
        Shared Function DefaultRegistrationText() As String
            Return ""
        End Function
        Shared Function DefaultReportFileName() As String
            Return ""
        End Function
        Shared Function DefaultSettingsFileName() As String
            Return ""
        End Function
        Shared Function DefaultUserName() As String
            Return ""
        End Function
        Shared Function DefaultWebsiteText() As String
            Return ""
        End Function
        Shared Function DefaultWorkFileName() As String
            Return ""
        End Function
        Shared Function DigitLetter0() As String
            Return ""
        End Function
        Shared Function DigitLetter1() As String
            Return ""
        End Function
        Shared Function DigitLetter2() As String
            Return ""
        End Function
        Shared Function DigitLetter3() As String
            Return ""
        End Function
        Shared Function DigitLetter4() As String
            Return ""
        End Function
        Shared Function DigitLetter5() As String
            Return ""
        End Function
        Shared Function DigitLetter6() As String
            Return ""
        End Function
        Shared Function DigitLetter7() As String
            Return ""
        End Function
        Shared Function DigitLetter8() As String
            Return ""
        End Function
        Shared Function DigitLetter9() As String
            Return ""
        End Function
        Shared Function EntryInterval() As String
            Return ""
        End Function
        Shared Function EntryMarker() As String
            Return ""
        End Function
        Shared Function EntrySection() As String
            Return ""
        End Function
        Shared Function EntrySuffix() As String
            Return ""
        End Function
        Shared Function EnvironmentVariableName() As String
            Return ""
        End Function
        Shared Function ErrorPrefix() As String
            Return ""
        End Function
        Shared Function FieldValueA() As String
            Return ""
        End Function
        Shared Function FieldValueB() As String
            Return ""
        End Function
        Shared Function FieldValueC() As String
            Return ""
        End Function
        Shared Function FormatMarkA() As String
            Return ""
        End Function
        Shared Function FormatMarkB() As String
            Return ""
        End Function
        Shared Function Group10Digit() As String
            Return ""
        End Function
        Shared Function Group10Letter1() As String
            Return ""
        End Function
        Shared Function Group10Letter2() As String
            Return ""
        End Function
        Shared Function Group1Digit() As String
            Return ""
        End Function
        Shared Function Group1Letter2() As String
            Return ""
        End Function
        Shared Function Group1Letter3() As String
            Return ""
        End Function
        Shared Function Group2Digit() As String
            Return ""
        End Function
        Shared Function Group2Letter2() As String
            Return ""
        End Function
        Shared Function Group3Digit() As String
            Return ""
        End Function
        Shared Function Group3Letter3() As String
            Return ""
        End Function
        Shared Function Group4Digit() As String
            Return ""
        End Function
        Shared Function Group4Letter2() As String
            Return ""
        End Function
        Shared Function Group4Letter3() As String
            Return ""
        End Function
        Shared Function Group5Digit() As String
            Return ""
        End Function
        Shared Function Group5Letter2() As String
            Return ""
        End Function
        Shared Function Group6Digit() As String
            Return ""
        End Function
        Shared Function Group6Letter2() As String
            Return ""
        End Function
        Shared Function Group6Letter3() As String
            Return ""
        End Function
        Shared Function Group7Digit() As String
            Return ""
        End Function
        Shared Function Group7Letter2() As String
            Return ""
        End Function
        Shared Function Group8Digit() As String
            Return ""
        End Function
        Shared Function Group8Letter1() As String
            Return ""
        End Function
        Shared Function Group8Letter2() As String
            Return ""
        End Function
        Shared Function Group9Digit() As String
            Return ""
        End Function
        Shared Function Group9Letter1() As String
            Return ""
        End Function
        Shared Function Group9Letter2() As String
            Return ""
        End Function
        Shared Function HeaderMarker() As String
            Return ""
        End Function
        Shared Function KeySeparator() As String
            Return ""
        End Function
        Shared Function LicenseType0() As String
            Return ""
        End Function
        Shared Function LicenseType1() As String
            Return ""
        End Function
        Shared Function LicenseType2() As String
            Return ""
        End Function
        Shared Function LimitMarker() As String
            Return ""
        End Function
        Shared Function LineMarker() As String
            Return ""
        End Function
        Shared Function LoadActivationIdLabelName() As String
            Return ""
        End Function
        Shared Function LoadActivationIdText() As String
            Return ""
        End Function
        Shared Function LoadBackupPrefix() As String
            Return ""
        End Function
        Shared Function LoadBackupSuffix() As String
            Return ""
        End Function
        ''' <summary>
        ''' This is one of the three read actions in ReadWriteConfig, with ReadCommand and
        ''' ReadAction. Any of them makes that method fill all 23 ByRef fields from the decrypted
        ''' file. A field with no stored line comes back empty, and n comes back through Val and
        ''' CShort. The method then returns without writing the file.
        ''' </summary>
        Shared Function LoadConfigAction() As String
            Return ""
        End Function
        ''' <summary>
        ''' SetupHelpers.ConfigSection takes this value once, at module initialisation. As the
        ''' section argument of ReadWriteConfig, it becomes the first part of the section|name|key|
        ''' tag that begins every stored line of the record. Lines under another section are never
        ''' matched by that record's reads or removals.
        ''' </summary>
        Shared Function LoadConfigSection() As String
            Return ""
        End Function
        Shared Function LoadContentsLabelName() As String
            Return ""
        End Function
        Shared Function LoadContentsText() As String
            Return ""
        End Function
        Shared Function LoadCopyrightLabelName() As String
            Return ""
        End Function
        Shared Function LoadCopyrightText() As String
            Return ""
        End Function
        Shared Function LoadLicenseTypeText() As String
            Return ""
        End Function
        Shared Function LoadOfflineMode() As String
            Return ""
        End Function
        Shared Function LoadOkButtonName() As String
            Return ""
        End Function
        Shared Function LoadShapeLabelName() As String
            Return ""
        End Function
        Shared Function LoadString10024Len10() As String
            Return ""
        End Function
        Shared Function LoadString10244Len52() As String
            Return ""
        End Function
        Shared Function LoadString10530Len38() As String
            Return ""
        End Function
        Shared Function LoadString10568Len30() As String
            Return ""
        End Function
        Shared Function LoadString10598Len30() As String
            Return ""
        End Function
        Shared Function LoadString10628Len24() As String
            Return ""
        End Function
        Shared Function LoadString1064Len18() As String
            Return ""
        End Function
        Shared Function LoadString11598Len18() As String
            Return ""
        End Function
        Shared Function LoadString1198Len24() As String
            Return ""
        End Function
        Shared Function LoadString1198Len36() As String
            Return ""
        End Function
        Shared Function LoadString1252Len16() As String
            Return ""
        End Function
        Shared Function LoadString1268Len48() As String
            Return ""
        End Function
        Shared Function LoadString1388Len12() As String
            Return ""
        End Function
        Shared Function LoadString1458Len14() As String
            Return ""
        End Function
        Shared Function LoadString1524Len12() As String
            Return ""
        End Function
        Shared Function LoadString1524Len24() As String
            Return ""
        End Function
        Shared Function LoadString1564Len110() As String
            Return ""
        End Function
        Shared Function LoadString1744Len138() As String
            Return ""
        End Function
        Shared Function LoadString1956Len38() As String
            Return ""
        End Function
        Shared Function LoadString2572Len38() As String
            Return ""
        End Function
        Shared Function LoadString2612Len22() As String
            Return ""
        End Function
        Shared Function LoadString2618Len16() As String
            Return ""
        End Function
        Shared Function LoadString284Len4() As String
            Return ""
        End Function
        Shared Function LoadString3024Len44() As String
            Return ""
        End Function
        Shared Function LoadString3242Len18() As String
            Return ""
        End Function
        Shared Function LoadString3242Len24() As String
            Return ""
        End Function
        Shared Function LoadString350Len8() As String
            Return ""
        End Function
        Shared Function LoadString3572Len28() As String
            Return ""
        End Function
        Shared Function LoadString3678Len20() As String
            Return ""
        End Function
        Shared Function LoadString3924Len12() As String
            Return ""
        End Function
        Shared Function LoadString3982Len38() As String
            Return ""
        End Function
        Shared Function LoadString4132Len30() As String
            Return ""
        End Function
        Shared Function LoadString4326Len20() As String
            Return ""
        End Function
        Shared Function LoadString4650Len26() As String
            Return ""
        End Function
        Shared Function LoadString4700Len10() As String
            Return ""
        End Function
        Shared Function LoadString530Len22() As String
            Return ""
        End Function
        Shared Function LoadString5358Len24() As String
            Return ""
        End Function
        ''' <summary>
        ''' gst_FORMTYPE_LICENSE_KEY_INSERT copies this when SetupHelpers initialises. Later calls
        ''' here are not seen through that field, because it is ReadOnly and filled only once.
        ''' </summary>
        Shared Function LoadString5382Len42() As String
            Return ""
        End Function
        Shared Function LoadString5502Len156() As String
            Return ""
        End Function
        Shared Function LoadString5868Len18() As String
            Return ""
        End Function
        Shared Function LoadString5946Len28() As String
            Return ""
        End Function
        Shared Function LoadString6252Len172() As String
            Return ""
        End Function
        Shared Function LoadString642Len28() As String
            Return ""
        End Function
        Shared Function LoadString718Len4() As String
            Return ""
        End Function
        Shared Function LoadString7228Len12() As String
            Return ""
        End Function
        Shared Function LoadString7260Len22() As String
            Return ""
        End Function
        Shared Function LoadString7546Len26() As String
            Return ""
        End Function
        Shared Function LoadString76Len14() As String
            Return ""
        End Function
        Shared Function LoadString7714Len22() As String
            Return ""
        End Function
        Shared Function LoadString78Len12() As String
            Return ""
        End Function
        Shared Function LoadString8092Len120() As String
            Return ""
        End Function
        Shared Function LoadString8308Len42() As String
            Return ""
        End Function
        Shared Function LoadString834Len22() As String
            Return ""
        End Function
        Shared Function LoadString8414Len16() As String
            Return ""
        End Function
        Shared Function LoadString8638Len242() As String
            Return ""
        End Function
        Shared Function LoadString8880Len20() As String
            Return ""
        End Function
        Shared Function LoadString90Len18() As String
            Return ""
        End Function
        Shared Function LoadString90Len42() As String
            Return ""
        End Function
        Shared Function LoadString9738Len34() As String
            Return ""
        End Function
        Shared Function LoadTitleFontName() As String
            Return ""
        End Function
        Shared Function LoadTitleOneLabelName() As String
            Return ""
        End Function
        Shared Function LoadTitleText() As String
            Return ""
        End Function
        Shared Function LoadTitleThreeLabelName() As String
            Return ""
        End Function
        Shared Function LoadTitleTwoLabelName() As String
            Return ""
        End Function
        Shared Function LoadTrialLicenseType() As String
            Return ""
        End Function
        Shared Function MismatchMessage() As String
            Return ""
        End Function
        Shared Function MismatchTitle() As String
            Return ""
        End Function
        Shared Function NoLimitMarker() As String
            Return ""
        End Function
        Shared Function PathSeparator() As String
            Return ""
        End Function
        Shared Function ProductSection() As String
            Return ""
        End Function
        ''' <summary>
        ''' This is a read action of ReadWriteConfig. A read leaves the file untouched, and it also
        ''' overwrites every field the caller passed in, even ones the caller had filled.
        ''' </summary>
        Shared Function ReadAction() As String
            Return ""
        End Function
        ''' <summary>
        ''' This text has two roles. SetupHelpers.ProductId is copied from it at module
        ''' initialisation, and ReadWriteConfig treats it as the first read action. If the caller's
        ''' command argument is not any known action but the section argument is, ReadWriteConfig
        ''' swaps the two first. So a call with the action and section in either order still reads.
        ''' An unknown command that is not swapped also falls into the read branch.
        ''' </summary>
        Shared Function ReadCommand() As String
            Return ""
        End Function
        Shared Function ReadErrorCaption() As String
            Return ""
        End Function
        Shared Function SourceFolderName() As String
            Return ""
        End Function
        Shared Function SourceFolderSuffix() As String
            Return ""
        End Function
        Shared Function SpaceText() As String
            Return ""
        End Function
        Shared Function TimeSeparator() As String
            Return ""
        End Function
        Shared Function TitleSeparator() As String
            Return ""
        End Function
        Shared Function UnlimitedValue() As String
            Return ""
        End Function
        Shared Function UnlockMarker() As String
            Return ""
        End Function
        ''' <summary>
        ''' This is a write action of ReadWriteConfig. Unlike the clear action, a write does not
        ''' drop the whole record first. It replaces only the lines of the fields it stores, one
        ''' prefix tag&amp;i&amp;"=" at a time, and keeps other fields' lines as they were. For
        ''' example, a write of s1 alone replaces the line with prefix tag&amp;"0=" and leaves a
        ''' stored t1 under tag&amp;"10=" in place.
        ''' </summary>
        Shared Function WriteAction() As String
            Return ""
        End Function
        ''' <summary>
        ''' This is the other write action. When both name and key are empty, a write appends each
        ''' non-empty value as a line of its own with no tag. So repeated writes grow the file, and
        ''' later reads cannot find these lines, because read prefixes always include the field
        ''' index. Before saving, empty lines are removed and the joined text is encrypted again
        ''' with EncryptOrDecrypt mode 0.
        ''' </summary>
        Shared Function WriteCommand() As String
            Return ""
        End Function
        Shared Function WriteErrorCaption() As String
            Return ""
        End Function
        Shared Function ZeroText() As String
            Return ""
        End Function
    End Class
End Namespace
