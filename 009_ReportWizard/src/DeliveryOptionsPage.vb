' Collects the report's delivery choices and keeps them on ReportManager.CurrentReport: export to
' a folder, publish to a web URL, print to a printer, and e-mail. On page entry the controls are
' restored from the report, with defaults such as the application's Export folder when nothing is
' saved. On validation and on page exit the controls are written back, and every field of an
' unchecked option is blanked. E-mail recipients live in a RichTextBox as ';'-separated tokens,
' underlined black when resolved and red when not. Tokens are checked with a regular expression
' and resolved through Active Directory lookups, with AppEnvironment.ResolvedAddresses as a cache
' shared across calls. The publish overwrite choice is held in PublishOverwriteOption by the radio
' button handlers and read from there whenever the report is saved.
Imports System.IO
Imports System.Drawing.Printing
Imports Pelvera.Office.Application.Logging
Imports Pelvera.DirectoryServices
Imports AppCore
Imports UiFramework
Partial Public Class DeliveryOptionsPage
    Inherits UiFramework.WizardPageBase

    ''' <summary>
    ''' Set once by the constructor. When True and the report has no saved export path, page entry
    ''' only selects a default file type and leaves the Export box and folder alone.
    ''' </summary>
    Private FromDesigner As Boolean
    Public EditFileName As String = ""
    Public EditFileFileFormat As String = ""
    Public EditFilePublishURL As String = ""
    Public EditFilePublishFileFormat As String = ""
    Public EditFileOverWriteStatus As String = ""
    Public EditFilePrinterName As String = ""
    ''' <summary>
    ''' Caption of the checked overwrite radio button with its '&amp;' removed. ValidateInput and
    ''' the page-exit handler write it to CurrentReport.PublishFormat, and page entry matches it
    ''' against fixed captions.
    ''' </summary>
    Private PublishOverwriteOption As String

    Public Sub New(ByVal fDesigner As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Stored before any page event can run, because the page-enter handler reads it to choose
        ' the export defaults.
        Me.FromDesigner = fDesigner

        ' PageSetupButton has no Handles clause, so this AddHandler is its only wiring; without it
        ' the button does nothing.
        AddHandler PageSetupButton.Click, AddressOf PageSetupButton_Click
    End Sub

    ''' <summary>
    ''' Runs the full validation first, which also writes the page's values to CurrentReport, so the
    ''' ApplyTo dialog opens only when the inputs pass and the report already holds them. Only an OK
    ''' result sets ReportManager.IsReportLoaded. Errors from creating or showing the dialog are
    ''' logged and swallowed.
    ''' </summary>
    Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToButton.Click
        If ValidateInput2() Then
            Try
                Dim CIDialog As New ApplyToForm(ReportManager.CurrentReport.AvilableColumns, "DeliveryOptions")
                Using CIDialog
                    CIDialog.ShowDialog()
                    If CIDialog.DialogResult = DialogResult.OK Then
                        ReportManager.IsReportLoaded = True
                    End If
                End Using
            Catch Ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DeliveryOptionsPage", "cmdApplyTo_Click()", Ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each of the four delivery checkboxes enables its own panel. ApplyToButton is turned off only
    ''' when the box being cleared was the last one checked, so the button stays enabled while any
    ''' option is on.
    ''' </summary>
    Private Sub chkExport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportCheckBox.CheckedChanged

        If ExportCheckBox.Checked Then
            ExportPanel.Enabled = True
            ApplyToButton.Enabled = True
        Else
            ExportPanel.Enabled = False

            If PublishCheckBox.Checked = False And PrintCheckBox.Checked = False _
            And EmailCheckBox.Checked = False Then
                ApplyToButton.Enabled = False
            End If
        End If

    End Sub

    Public Overrides Sub InitializeSession()

        MyBase.InitializeSession()

    End Sub

    ''' <summary>
    ''' Applies the same panel and ApplyTo rule as the export handler, here to the publish panel.
    ''' </summary>
    Private Sub chkPublish_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PublishCheckBox.CheckedChanged

        If PublishCheckBox.Checked Then
            PublishPanel.Enabled = True
            ApplyToButton.Enabled = True
        Else
            PublishPanel.Enabled = False
            If ExportCheckBox.Checked = False And PrintCheckBox.Checked = False _
            And EmailCheckBox.Checked = False Then
                ApplyToButton.Enabled = False
            End If
        End If

        ' Toggling Publish sets the stored choice to the caption of the checked radio button,
        ' or to the "Do not overwrite" caption when none is checked.
        PublishOverwriteOption = Replace(DoNotOverwriteRadioButton.Text, "&", "")
        ReportOverwriteStatus_CheckedChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Applies the same panel and ApplyTo rule to the printer panel.
    ''' </summary>
    Private Sub chkPrint_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintCheckBox.CheckedChanged

        If PrintCheckBox.Checked Then
            PrinterPanel.Enabled = True
            ApplyToButton.Enabled = True
        Else
            PrinterPanel.Enabled = False
            If ExportCheckBox.Checked = False And PublishCheckBox.Checked = False _
            And EmailCheckBox.Checked = False Then
                ApplyToButton.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each branch stores the caption of whichever button is checked, so the result depends on the
    ''' button state when the call happens, not on which of the three events raised it. With none
    ''' checked, the field keeps its previous value.
    ''' </summary>
    Private Sub ReportOverwriteStatus_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
     Handles DoNotOverwriteRadioButton.CheckedChanged, OverwriteRadioButton.Click, CreateNewVersionRadioButton.Click

        If DoNotOverwriteRadioButton.Checked Then
            PublishOverwriteOption = Replace(DoNotOverwriteRadioButton.Text, "&", "")
        ElseIf OverwriteRadioButton.Checked Then
            PublishOverwriteOption = Replace(OverwriteRadioButton.Text, "&", "")
        ElseIf CreateNewVersionRadioButton.Checked Then
            PublishOverwriteOption = Replace(CreateNewVersionRadioButton.Text, "&", "")

        End If
    End Sub

    ''' <summary>
    ''' Public override entry point for page validation. It only forwards to ValidateInput, so
    ''' callers get both the checks and the writes to CurrentReport.
    ''' </summary>
    Public Overrides Function ValidateInput2() As Boolean
        Dim bContinue As Boolean
        bContinue = ValidateInput()
        Return bContinue

    End Function

    ''' <summary>
    ''' Checks run in a fixed order: at least one option, then export path, publish URL and e-mail.
    ''' The first failure shows a message and returns False before anything is written. Only when
    ''' every check passes does the second half copy the controls into CurrentReport, blanking the
    ''' fields of unchecked options.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim sErrMsg As String
        Dim ValidInput As Boolean = True
        Dim bValidityCheck, bValidURL As Boolean
        sErrMsg = ""
        bValidityCheck = False : bValidURL = False
        Dim sMailToAddress As String = ""
        ' All four boxes unchecked is rejected before any per-option check runs.
        If PublishCheckBox.Checked = False And ExportCheckBox.Checked = False And EmailCheckBox.Checked = False And _
            PrintCheckBox.Checked = False Then
            MsgBox("Select at least one delivery option.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
            Return False
        Else
            If ExportCheckBox.Checked Then
                If ExportPathTextBox.Text = "" Then
                    MsgBox("Specify the path to export the selected report.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    ExportPathTextBox.Focus()
                    Return False
                ElseIf Not IO.Directory.Exists(ExportPathTextBox.Text) Then
                    MsgBox("Enter the valid export path.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    ExportPathTextBox.Focus()
                    Return False
                End If
            End If

            If PublishCheckBox.Checked Then
                If Trim(PublishUrlTextBox.Text) = "" Then
                    MsgBox("Specify the URL to publish the selected report.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    PublishUrlTextBox.Focus()
                    Return False

                ElseIf Not LCase(Trim(PublishUrlTextBox.Text)).StartsWith("http://") And _
                                                 Not LCase(Trim(PublishUrlTextBox.Text)).StartsWith("https://") Then
                    MsgBox("Invalid URI. The format of the URL could not be determined.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                    PublishUrlTextBox.Focus()
                    Return False

                End If


            End If
            If EmailCheckBox.Checked Then
                ' A To box that holds only spaces counts as empty.
                If String.IsNullOrEmpty(Trim(ToAddressTextBox.Text)) Then
                    MessageBox.Show("Enter a value for To address.", _
                                    "E-mail Feature", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
                If Not String.IsNullOrEmpty(ToAddressTextBox.Text) Then
                    Dim validAddress As String = ""
                    ' Fails when any ';'-separated recipient cannot be turned into an address that
                    ' passes IsValidMailAddress. The resolved list written to validAddress is not
                    ' used afterwards.
                    If (Not ValidateRecipients(ToAddressTextBox, validAddress)) Then
                        MessageBox.Show("Enter a valid To address in someone@example.com format.", _
                                         "E-mail Feature", _
                             MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If
                ' This call produces the resolved address list kept in sMailToAddress and written
                ' to EmailReportTo below. If it fails, the list is cleared.
                If Not ValidateRecipients(ToAddressTextBox, sMailToAddress) Then
                    sMailToAddress = ""
                End If
                If Trim(EmailFormatComboBox.Text) = "" Then
                    MessageBox.Show("Choose any one file format.", "E-mail Feature", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If
            End If
        End If


        Try
            If ValidInput = True Then
                If ExportCheckBox.Checked Then
                    ' Export and publish paths are stored untrimmed here, whereas the page-exit
                    ' handler trims them.
                    ReportManager.CurrentReport.ExportToFiles = ExportPathTextBox.Text
                    ReportManager.CurrentReport.ExportAs = ExportFileTypeComboBox.Text
                Else
                    ReportManager.CurrentReport.ExportToFiles = ""
                    ReportManager.CurrentReport.ExportAs = ""
                End If
                If PublishCheckBox.Checked Then
                    ReportManager.CurrentReport.PublishToWebPath = PublishUrlTextBox.Text
                    ReportManager.CurrentReport.PublishAs = PublishFileTypeComboBox.Text
                    ' Taken from the field kept by the radio button handlers rather than read from
                    ' the buttons directly.
                    ReportManager.CurrentReport.PublishFormat = PublishOverwriteOption
                Else
                    ReportManager.CurrentReport.PublishToWebPath = ""
                    ReportManager.CurrentReport.PublishAs = ""
                    ReportManager.CurrentReport.PublishFormat = ""
                End If
                If PrintCheckBox.Checked Then
                    ReportManager.CurrentReport.PrintToPrinter = PrinterComboBox.Text
                Else
                    ReportManager.CurrentReport.PrintToPrinter = ""
                End If
                If EmailCheckBox.Checked Then
                    Dim m_SmtpServer As String = ""
                    Dim m_SenderAddress As String = ""
                    Dim m_The_Name As String = ""
                    Dim m_Email As String = ""
                    Dim m_To_carbon_copy As String = ""
                    Dim m_To_Blind_carbon_copy As String = ""
                    Dim m_To_Address As String = ""
                    Dim EmailSubject As String = ""
                    Dim EmailBody As String = ""
                    Dim ImportanceofEmail As String = ""
                    Dim EmailAttachments As String = ""
                    Dim NumberofColumns As Integer = 2
                    Dim Today_Date As Date = #1/1/1111#
                    Dim IncludeShares As Boolean = False
                    ' Only m_SmtpServer and m_SenderAddress are read after this call; the other
                    ' locals are passed with fixed starting values and then ignored.
                    AppEnvironment.Emailsettings(m_The_Name, m_Email, m_To_carbon_copy, m_To_Blind_carbon_copy, m_To_Address, m_SmtpServer, m_SenderAddress, EmailSubject, EmailBody, ImportanceofEmail, EmailAttachments, NumberofColumns, Today_Date, IncludeShares)
                    ReportManager.CurrentReport.EmailSmtpServer = m_SmtpServer
                    ' Holds the list resolved by ValidateRecipients above, joined with ';'.
                    ReportManager.CurrentReport.EmailReportTo = sMailToAddress
                    ReportManager.CurrentReport.EmailReport = Trim(EmailFormatComboBox.Text)
                    ReportManager.CurrentReport.EmailSenderAddress = m_SenderAddress
                    ReportManager.CurrentReport.EmailCarbonCopyReportTo = ""
                    ' A subject or body already on the report is kept; only an empty one receives
                    ' the default text.
                    If ReportManager.CurrentReport.EmailSubject = "" Then
                        ReportManager.CurrentReport.EmailSubject = "Report generated by ARK for SharePoint 2007 (ARKSP)"
                    End If


                    If ReportManager.CurrentReport.EmailBody = "" Then
                        ReportManager.CurrentReport.EmailBody = "Please find attached the report generated by ARKSP."
                    End If

                Else
                    ' Unlike the page-exit handler, this branch leaves EmailBody as it is when
                    ' e-mail is off.
                    ReportManager.CurrentReport.EmailSmtpServer = ""
                    ReportManager.CurrentReport.EmailReportTo = ""
                    ReportManager.CurrentReport.EmailSenderAddress = ""
                    ReportManager.CurrentReport.EmailSubject = ""
                    ReportManager.CurrentReport.EmailCarbonCopyReportTo = ""
                    ReportManager.CurrentReport.EmailReport = ""
                    ReportManager.CurrentReport.IncludeDashboardImageInMail = False
                End If
            End If
            Return ValidInput
        Catch Ex As Exception
            ' Any exception while writing to the report is logged and returned as failed
            ' validation.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DeliveryOptionsPage", "ValidateInput()", Ex.Message)
            Return False
        End Try

    End Function

    Private Function Split(ByVal sInput As String) As Boolean
        Dim sMailAddress As String()
        Dim ValidMailAddress As Boolean = False
        If sInput.Trim.Contains(";") Then
            sMailAddress = sInput.Trim.Split(";")
        Else
            ReDim sMailAddress(1)
            sMailAddress(0) = sInput
        End If
        For i As Integer = 0 To sMailAddress.Length - 1
            If Not String.IsNullOrEmpty(sMailAddress(i)) Then
                If AppEnvironment.ResolvedAddresses.Keys.Count > 0 Then
                    If AppEnvironment.ResolvedAddresses.ContainsKey(sMailAddress(i)) Or AppEnvironment.ResolvedAddresses.ContainsValue(sMailAddress(i)) Then
                        AddRecipientToken(sMailAddress(i), True)
                    Else
                        AddRecipientToken(sMailAddress(i), False)
                    End If
                Else
                    AddRecipientToken(sMailAddress(i), False)
                End If
            End If
        Next
        Return ValidMailAddress
    End Function

    ''' <summary>
    ''' If the box does not hold an existing folder, a message is shown but the browser still opens,
    ''' starting from whatever SelectedPath it already had. Only OK changes the text box.
    ''' </summary>
    Private Sub cmdExportBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportBrowseButton.Click
        Try
            Using ExportFolderDialog
                If Directory.Exists(ExportPathTextBox.Text) Then
                    ExportFolderDialog.SelectedPath = ExportPathTextBox.Text
                Else
                    MessageBox.Show("Unable to find the specified export path.", DatabaseManager.ApplicationTitle, MessageBoxButtons.OK)
                End If

                ExportFolderDialog.Description = "Select the place where you want to export the selected report. Then click OK button"
                If ExportFolderDialog.ShowDialog() = DialogResult.OK Then
                    ExportPathTextBox.Text = ExportFolderDialog.SelectedPath
                End If
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DeliveryOptionsPage", "cmdExportBrowse_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the page from CurrentReport. Setting a checkbox's Checked fires its CheckedChanged
    ''' handler when the value changes, so restoring a saved option also enables its panel and
    ''' ApplyToButton.
    ''' </summary>
    Private Sub PR_SelectDeliveryOptions_BeforeEnter(ByVal obs As WizardPageBase) Handles MyBase.PageEnter
        If ReportManager.CurrentReport.ExportToFiles <> "" Then
            ExportCheckBox.Checked = True
            ExportPathTextBox.Text = ReportManager.CurrentReport.ExportToFiles
            ExportFileTypeComboBox.Text = ReportManager.CurrentReport.ExportAs
        Else
            ' With no saved export path, what gets defaulted depends on the designer flag. Outside
            ' the designer and with publish off, the page defaults to exporting into the
            ' application's Export folder with the first file type. From the designer, only the
            ' file type is defaulted.
            If FromDesigner = False Then
                If PublishCheckBox.Checked = False Then
                    ExportCheckBox.Checked = True
                    ExportPathTextBox.Text = Path.Combine(AppEnvironment.ApplicationPath, "Export")
                    ExportFileTypeComboBox.SelectedIndex = 0
                End If
            Else
                ExportFileTypeComboBox.SelectedIndex = 0
            End If
        End If

        If ReportManager.CurrentReport.PublishToWebPath <> "" Then
            PublishCheckBox.Checked = True
            PublishUrlTextBox.Text = ReportManager.CurrentReport.PublishToWebPath
            PublishFileTypeComboBox.Text = ReportManager.CurrentReport.PublishAs
            ' These strings are the radio button captions with the '&' mnemonic removed, as
            ' ReportOverwriteStatus_CheckedChanged stores them. "&Do not overwrite" gives "Do not
            ' overwrite", "O&verwrite" gives "Overwrite", and "Crea&te a new version" gives
            ' "Create a new version". Renaming a caption stops a saved choice from being restored.
            ' This must come after checking PublishCheckBox, because when that box changes,
            ' chkPublish_CheckedChanged resets the stored option from the radio buttons.
            If ReportManager.CurrentReport.PublishFormat = "Do not overwrite" Then
                DoNotOverwriteRadioButton.Checked = True
            ElseIf ReportManager.CurrentReport.PublishFormat = "Overwrite" Then
                OverwriteRadioButton.Checked = True
            ElseIf ReportManager.CurrentReport.PublishFormat = "Create a new version" Then
                CreateNewVersionRadioButton.Checked = True
            End If
        Else
            ' With no saved URL, the first publish file type is selected unless publish is already
            ' checked, so a choice made earlier is not overwritten.
            If PublishCheckBox.Checked = False Then
                PublishFileTypeComboBox.SelectedIndex = 0
            End If
        End If

        If ReportManager.CurrentReport.PrintToPrinter <> "" Then
            PrintCheckBox.Checked = True
            ' Reads the report's page-setup values before the saved printer name is put back into
            ' the combo box.
            ChangeToPrintProperty()
            PrinterComboBox.Text = ReportManager.CurrentReport.PrintToPrinter
        End If

        If ReportManager.CurrentReport.EmailReportTo <> "" Then

            EmailCheckBox.Checked = True
            ' Each saved recipient is re-added as an underlined token followed by a plain ';', the
            ' same form AddRecipientToken gives resolved names. The box therefore ends with ';',
            ' which ValidateRecipients strips. Empty entries from doubled or trailing ';' are
            ' skipped.
            Dim sMailSplit As String() = ReportManager.CurrentReport.EmailReportTo.Trim.Split(";")
            ToAddressTextBox.Text = ""
            For i As Integer = 0 To sMailSplit.Length - 1
                If Not String.IsNullOrEmpty(sMailSplit(i)) Then

                    ToAddressTextBox.SelectionFont = New Font("Arial", 10, FontStyle.Underline)
                    ToAddressTextBox.SelectionColor = Color.Black
                    ToAddressTextBox.SelectedText = sMailSplit(i)
                    ToAddressTextBox.SelectionFont = New Font("Arial", 10, FontStyle.Regular)
                    ToAddressTextBox.SelectionColor = Color.Black
                    ToAddressTextBox.SelectedText = ";"
                End If
            Next

            EmailFormatComboBox.Text = ReportManager.CurrentReport.EmailReport
        Else
            ' Without saved recipients, e-mail is unchecked and the first e-mail format is
            ' selected, replacing any format left from an earlier visit.
            EmailCheckBox.Checked = False
            EmailFormatComboBox.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Shows the report name: ReportNameMOSS for a report that is not an existing one, ReportName
    ''' otherwise. It then rebuilds the printer list from the printers installed on this machine on
    ''' every entry.
    ''' </summary>
    Private Sub PublishSettingsPage_BeforeEnter(ByVal obs As WizardPageBase) Handles MyBase.BeforeEnter
        If DatabaseManager.IsExistingReport = False Then
            ReportNameLabel.Text = ReportManager.CurrentReport.ReportNameMOSS
        Else
            ReportNameLabel.Text = ReportManager.CurrentReport.ReportName
        End If
        Try
            PrinterComboBox.Items.Clear()

            Dim PrinterName As String
            For Each PrinterName In PrinterSettings.InstalledPrinters
                PrinterComboBox.Items.Add(PrinterName)
            Next

            ' With no printers, the combo gets a placeholder entry and Print is disabled, so the
            ' Items(0) read below always has an entry to show.
            If PrinterComboBox.Items.Count <= 0 Then
                PrinterComboBox.Items.Add("No Printers Found")
                PrintCheckBox.Enabled = False
            Else
                PrintCheckBox.Enabled = True
            End If

            ' Selects the first printer each time; a saved printer name is put back by the
            ' page-enter handler.
            PrinterComboBox.Text = PrinterComboBox.Items(0)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DeliveryOptionsPage", "PublishSettingsPage_BeforeEnter()", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Copies the report's margins, paper size, print range and paper source into new printing
    ''' objects. Any exception, such as a property returning Nothing, is logged and the remaining
    ''' copies are skipped.
    ''' </summary>
    Private Sub ChangeToPrintProperty()

        Dim Pmargin As New System.Drawing.Printing.Margins
        Dim PpaperSize As New PaperSize
        Dim ProvidePrinterRange As PrintRange
        Dim PpaperSource As New PaperSource
        Try
            Pmargin.Bottom = ReportManager.CurrentReport.MarginsPaper.Bottom
            Pmargin.Left = ReportManager.CurrentReport.MarginsPaper.Left
            Pmargin.Right = ReportManager.CurrentReport.MarginsPaper.Right
            Pmargin.Top = ReportManager.CurrentReport.MarginsPaper.Top
            PpaperSize.RawKind = ReportManager.CurrentReport.PaperSize.RawKind
            PpaperSize.Height = ReportManager.CurrentReport.PaperSize.Height
            PpaperSize.Width = ReportManager.CurrentReport.PaperSize.Width
            ProvidePrinterRange = ReportManager.CurrentReport.PrinterRange
            PpaperSource.RawKind = ReportManager.CurrentReport.PaperSource.RawKind
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DeliveryOptionsPage", "SetPageSetupDetails()", Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the page to CurrentReport on leaving, without the checks ValidateInput makes. Paths
    ''' and URLs are trimmed and unchecked options are blanked. Recipients are resolved again, so
    ''' EmailReportTo holds only the ';'-joined addresses, or nothing if any recipient fails.
    ''' </summary>
    Private Sub PRO_ConfigurationSettingsPage_PageExit(ByVal obs As WizardPageBase) Handles MyBase.PageExit
        If ExportCheckBox.Checked Then
            ReportManager.CurrentReport.ExportToFiles = Trim(ExportPathTextBox.Text)
            ReportManager.CurrentReport.ExportAs = ExportFileTypeComboBox.Text
        Else
            ReportManager.CurrentReport.ExportToFiles = ""
            ReportManager.CurrentReport.ExportAs = ""
        End If
        If PublishCheckBox.Checked Then
            ReportManager.CurrentReport.PublishToWebPath = Trim(PublishUrlTextBox.Text)
            ReportManager.CurrentReport.PublishAs = PublishFileTypeComboBox.Text
            ReportManager.CurrentReport.PublishFormat = PublishOverwriteOption
        Else
            ReportManager.CurrentReport.PublishToWebPath = ""
            ReportManager.CurrentReport.PublishAs = ""
            ReportManager.CurrentReport.PublishFormat = ""
        End If
        If PrintCheckBox.Checked Then
            ReportManager.CurrentReport.PrintToPrinter = PrinterComboBox.Text
        Else
            ReportManager.CurrentReport.PrintToPrinter = ""
        End If
        If EmailCheckBox.Checked Then

            Dim m_SmtpServer As String = ""
            Dim m_SenderAddress As String = ""
            Dim sMailToAddress As String = ""
            Dim m_The_Name As String = ""
            Dim m_Email As String = ""
            Dim m_To_carbon_copy As String = ""
            Dim m_To_Blind_carbon_copy As String = ""
            Dim m_To_Address As String = ""
            Dim EmailSubject As String = ""
            Dim EmailBody As String = ""
            Dim ImportanceofEmail As String = ""
            Dim EmailAttachments As String = ""
            Dim NumberofColumns As Integer = 2
            Dim Today_Date As Date = #1/1/1111#
            Dim IncludeShares As Boolean = False
            ' As in ValidateInput, only the SMTP server and sender address are used from this
            ' call.
            AppEnvironment.Emailsettings(m_The_Name, m_Email, m_To_carbon_copy, m_To_Blind_carbon_copy, m_To_Address, m_SmtpServer, m_SenderAddress, EmailSubject, EmailBody, ImportanceofEmail, EmailAttachments, NumberofColumns, Today_Date, IncludeShares)

            ' If any token cannot be resolved to a valid address, EmailReportTo is stored empty
            ' rather than partly filled.
            If Not ValidateRecipients(ToAddressTextBox, sMailToAddress) Then
                sMailToAddress = ""
            End If
            ReportManager.CurrentReport.EmailSmtpServer = m_SmtpServer
            ReportManager.CurrentReport.EmailReportTo = sMailToAddress
            ReportManager.CurrentReport.EmailReport = Trim(EmailFormatComboBox.Text)
            ReportManager.CurrentReport.EmailSenderAddress = m_SenderAddress
            ReportManager.CurrentReport.EmailCarbonCopyReportTo = ""
            If ReportManager.CurrentReport.EmailSubject = "" Then
                ReportManager.CurrentReport.EmailSubject = "Report generated by ARK for SharePoint 2007 (ARKSP)"
            End If
            If ReportManager.CurrentReport.EmailBody = "" Then
                ReportManager.CurrentReport.EmailBody = "Please find attached the report generated by ARKSP."
            End If
            ' An empty SMTP server does not block leaving the page; the user is only told that
            ' reports won't be e-mailed until one is set.
            If m_SmtpServer = "" Then
                MessageBox.Show("SMTP Server name has not been set for e-mailing reports. Reports will not be e-mailed unless a valid SMTP server and Sender e-mail address is provided in e-mail settings." & vbCrLf & vbCrLf & "Goto Tools menu and click Email Settings to specify the SMTP Server name and Sender e-mail address.", AppEnvironment.AppInfo().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ' Turning e-mail off clears every e-mail field, including the body, so re-enabling it
            ' later gets the default subject and body again.
            ReportManager.CurrentReport.EmailSmtpServer = ""
            ReportManager.CurrentReport.EmailReport = ""
            ReportManager.CurrentReport.EmailSenderAddress = ""
            ReportManager.CurrentReport.EmailReportTo = ""
            ReportManager.CurrentReport.EmailSubject = ""
            ReportManager.CurrentReport.EmailCarbonCopyReportTo = ""
            ReportManager.CurrentReport.EmailBody = ""
            ReportManager.CurrentReport.IncludeDashboardImageInMail = False

        End If
    End Sub
    ''' <summary>
    ''' Fills the export box with the application's Export folder on load; the page-enter handler
    ''' may later replace it with a saved path.
    ''' </summary>
    Private Sub PRO_DeliveryOptionsPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetExportPath()

    End Sub
    Public Shared Function ValidateEmailAddresses(ByVal MailAddress As String, Optional ByVal isSharePointuser As Boolean = False) As Boolean
        Dim boolValidityCheck As Boolean = False
        Dim DMailID2 As String = ""
        Dim MailAddressboolArray As String() = Nothing
        Dim i As Integer
        Dim RegExMatch1 As String()
        Dim item As String
        Dim m_AddressSpace As String()
        If MailAddress.Contains(";") Then
            MailAddressboolArray = MailAddress.Split(";")
        Else
            Array.Resize(MailAddressboolArray, 1)
            MailAddressboolArray(0) = MailAddress
        End If
        For Each DMailID2 In MailAddressboolArray
            If DMailID2.Contains("@") Then
                RegExMatch1 = DMailID2.Split("@")
                i = 0
                ' Splitting on '@' gives two parts for one '@', and more parts mean more than one
                ' '@'. Fewer than two parts cannot occur here, because the entry contains '@'.
                If RegExMatch1.Length <= 2 Then
                    For Each item In RegExMatch1
                        If item = "" Then
                            boolValidityCheck = False
                            MessageBox.Show("Invalid E-mail address format-'" & DMailID2 & "'", AppEnvironment.AppInfo().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return boolValidityCheck
                        Else
                            ' Index 1 is the domain part; the local part at index 0 is only
                            ' checked for being non-empty.
                            If i = 1 Then
                                If item.Contains(".") Then
                                    'For validating the presence of dots after '@' symbol in the entered E-mail address.
                                    m_AddressSpace = item.Split(".")
                                    If m_AddressSpace(0).ToString = "" Or m_AddressSpace(1).ToString = "" Then
                                        boolValidityCheck = False
                                        MessageBox.Show("Invalid E-mail address format-'" & DMailID2 & "'", AppEnvironment.AppInfo().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Return boolValidityCheck
                                    Else
                                        boolValidityCheck = True
                                    End If
                                Else
                                    boolValidityCheck = False
                                    MessageBox.Show("Invalid E-mail address format-'" & DMailID2 & "'", AppEnvironment.AppInfo().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Return boolValidityCheck
                                End If
                            End If
                        End If
                        i = i + 1
                    Next
                Else
                    boolValidityCheck = False

                    MessageBox.Show("Invalid E-mail address format-'" & DMailID2 & "'", AppEnvironment.AppInfo().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return boolValidityCheck
                End If
            Else
                boolValidityCheck = False
                MessageBox.Show("Invalid E-mail address format-'" & DMailID2 & "'", AppEnvironment.AppInfo().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return boolValidityCheck
            End If
        Next
        Return boolValidityCheck
    End Function
    ''' <summary>
    ''' Creates the Export folder under the application path when it is missing, and puts it in the
    ''' export box only if it exists afterwards. A failure to create it is logged and the box is
    ''' left as it was.
    ''' </summary>
    Private Sub SetExportPath()
        Try
            Dim ResultsFolder As String = AppEnvironment.ApplicationPath & "\Export"
            If Not Directory.Exists(ResultsFolder) Then
                Directory.CreateDirectory(ResultsFolder)
            End If
            If Directory.Exists(ResultsFolder) Then
                ExportPathTextBox.Text = ResultsFolder
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DeliveryOptionsPage", "SetExportPath()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the list picker through OpenListTamplateForSelection, which fills the publish URL box
    ''' when the user confirms.
    ''' </summary>
    Private Sub cmdURLBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UrlBrowseButton.Click

        Dim BTLC As New RecordState
        BTLC.Tooltip = "LIST"
        BTLC.Order = 3

        OpenListTamplateForSelection(BTLC)

    End Sub

    ''' <summary>
    ''' Shows TargetSelectionForm modally and copies its SelectedUrl into the publish URL box only
    ''' on OK. The form is closed and disposed either way.
    ''' </summary>
    Private Sub OpenListTamplateForSelection(ByVal LaunchListTree As RecordState)
        Dim LaunchListTreeListBox As New TargetSelectionForm(5)
        LaunchListTreeListBox.ShowDialog()

        If LaunchListTreeListBox.DialogResult = DialogResult.OK Then
            PublishUrlTextBox.Text = LaunchListTreeListBox.SelectedUrl
        End If
        LaunchListTreeListBox.Close()
        LaunchListTreeListBox.Dispose()
        LaunchListTreeListBox = Nothing

    End Sub

    ''' <summary>
    ''' Applies the same panel and ApplyTo rule to the e-mail panel.
    ''' </summary>
    Private Sub chkEmail_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EmailCheckBox.CheckedChanged
        If EmailCheckBox.Checked Then
            EmailPanel.Enabled = True
            ApplyToButton.Enabled = True
        Else
            EmailPanel.Enabled = False
            If ExportCheckBox.Checked = False And PublishCheckBox.Checked = False _
            And PrintCheckBox.Checked = False Then
                ApplyToButton.Enabled = False
            End If
        End If
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CustomizeButton.Click
        ReportManager.CurrentReport.EmailReportTo = Trim(ToAddressTextBox.Text)
        Dim EmailSettingsObj As New EmailSettingsDialog()


        EmailSettingsObj.ShowDialog()
        If (EmailSettingsObj.DialogResult = DialogResult.OK) Then

            ToAddressTextBox.Text = ""
            Dim sMailSplit As String() = ReportManager.CurrentReport.EmailReportTo.Trim.Split(";")

            For i As Integer = 0 To sMailSplit.Length - 1
                ToAddressTextBox.SelectionFont = New Font("Arial", 10, FontStyle.Underline)
                ToAddressTextBox.SelectionColor = Color.Black
                ToAddressTextBox.SelectedText = sMailSplit(i)
                ToAddressTextBox.SelectionFont = New Font("Arial", 10, FontStyle.Regular)
                ToAddressTextBox.SelectionColor = Color.Black
                ToAddressTextBox.SelectedText = ";"
            Next

            If (Not String.IsNullOrEmpty(ToAddressTextBox.Text.Trim())) Then
                If (ToAddressTextBox.Text.EndsWith(";")) Then
                    ToAddressTextBox.Text = ToAddressTextBox.Text.Remove(ToAddressTextBox.Text.Length - 1)
                End If
            End If

        End If
        EmailSettingsObj.Dispose()
        EmailSettingsObj = Nothing
    End Sub

    ''' <summary>
    ''' Hands the To box itself to the ActiveDirectory helper's GetDisplayNames; the helper is built
    ''' with a log file path under the application's log folder. Any exception is logged, and the
    ''' box stays as the helper left it.
    ''' </summary>
    Private Sub ToCheckNamesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CheckNamesButton.Click
        Dim m_ActiveDirectory As ActiveDirectory
        Try
            m_ActiveDirectory = New ActiveDirectory("Admin Report Kit for SharePoint 2007", "ARKSP", AppEnvironment.ApplicationPath & "\log\arksperrorlog.txt")
            m_ActiveDirectory.GetDisplayNames(ToAddressTextBox)

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("CustomizeEmailSettings", "ToCheckNamesButton_Click()", ex.Message)

        Finally
            m_ActiveDirectory = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Appends one recipient token at the To box's caret. A resolved token is written underlined in
    ''' black, then a regular black ';'. An unresolved token and its ';' are both written in red.
    ''' Empty or Nothing input adds nothing.
    ''' </summary>
    Public Sub AddRecipientToken(ByVal sLine As String, ByVal Emailvalid As Boolean, Optional ByVal AliasEmail As String = "")
        If (Not String.IsNullOrEmpty(sLine)) Then
            If Emailvalid = True Then
                ' Checking ContainsKey first keeps a name from being added twice, so the first
                ' alias stored for a name is the one kept.
                If AppEnvironment.ResolvedAddresses.ContainsKey(sLine) = False Then
                    AppEnvironment.ResolvedAddresses.Add(sLine, AliasEmail)
                End If

                ToAddressTextBox.SelectionFont = New Font("Arial", 10, FontStyle.Underline)
                ToAddressTextBox.SelectionColor = Color.Black
                ToAddressTextBox.SelectedText = sLine
                ToAddressTextBox.SelectionFont = New Font("Arial", 10, FontStyle.Regular)
                ToAddressTextBox.SelectionColor = Color.Black
                ToAddressTextBox.SelectedText = ";"
            Else
                ToAddressTextBox.SelectionColor = Color.Red
                ToAddressTextBox.SelectedText = sLine
                ToAddressTextBox.SelectedText = ";"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the To box entries sorted, with adjacent repeats removed, joined by ';'. Only the
    ''' whole text is trimmed, so " a" and "a" count as different entries. For example, "b;a;b"
    ''' sorts to a, b, b and gives "a;b". Errors are logged and whatever was built so far is
    ''' returned.
    ''' </summary>
    Private Function RemoveDuplicateNames() As String
        Dim sFinalString As String = ""
        Try
            Dim sSplitUemail As String() = ToAddressTextBox.Text.Trim().Split(";")

            Array.Sort(sSplitUemail)

            For i As Integer = 0 To sSplitUemail.Length - 1

                If i = 0 Then
                    sFinalString = sSplitUemail(0) & ";"
                ElseIf Not sSplitUemail(i - 1) = sSplitUemail(i) Then
                    sFinalString &= sSplitUemail(i) & ";"
                End If
            Next
            If sFinalString.EndsWith(";") Then
                sFinalString = sFinalString.Remove(sFinalString.Length - 1)
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "getUniqueAddresses()", ex.Message)

        End Try
        Return sFinalString
    End Function

    ''' <summary>
    ''' Resolves each ';'-separated name or address against Active Directory and rebuilds the To box
    ''' from the results. It connects through the ADsDSOObject OLE DB provider and searches from the
    ''' root domain naming context read from RootDSE. The return value is the settled entries joined
    ''' by ';' without a trailing ';'. Any exception returns an empty string after logging, and the
    ''' connection is disposed in every case.
    ''' </summary>
    Public Function ResolveActiveDirectoryUsers(ByVal names As String) As String
        Dim separator As Char = ";"c
        Dim was As String = ""
        Dim connString As String = ""
        Dim i As Integer = 0
        Dim AD_All_users As String = ""
        Dim strClassName As String = ""
        Dim linestr As String
        Dim array_linestr As String()
        Dim strDisName As String
        Dim strMailName As String
        Dim bValidMailAddress As Boolean
        Dim objConn As OleDb.OleDbConnection = Nothing
        Dim da As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim dr2 As DataRow
        Dim strSelectSQL As String
        Try
            connString = "Provider=ADsDSOObject;" & _
                                        "Data Source=Active Directory Provider"

            ' Create and open a connection object.
            objConn = New OleDb.OleDbConnection(connString)
            objConn.Open()
            Dim AD_ROOT As Object = GetObject("LDAP://RootDSE")
            AD_All_users = AD_ROOT.[Get]("RootDomainNamingContext")
            AD_All_users = "LDAP://" & AD_All_users
            If Not String.IsNullOrEmpty(names) Then

                ' The box is rebuilt only from the tokens written during this call.
                ToAddressTextBox.Text = ""
                array_linestr = names.Split(separator)
                For Each linestr In array_linestr
                    strDisName = ""
                    strMailName = ""
                    bValidMailAddress = True
                    linestr = Trim(linestr)
                    If Not String.IsNullOrEmpty(linestr) Then

                        ' Single quotes are doubled so that a name containing an apostrophe stays
                        ' inside the quoted filter value.
                        Dim sSafeLine As String = linestr.Replace("'", "''")
                        ' Tokens containing '@' are matched against mail and others against Name.
                        ' The trailing '*' makes this a prefix match, so a short token such as
                        ' "jo" can match several users.
                        If linestr.Contains("@") Then
                            strSelectSQL = "Select Name,mail from '" & AD_All_users & "' where objectcategory ='user' and objectclass='user' and mail='" & sSafeLine & "*'"
                        Else
                            strSelectSQL = "Select Name,mail from '" & AD_All_users & "' where objectcategory ='user' and objectclass='user' and Name='" & sSafeLine & "*'"
                        End If
                        da = New OleDb.OleDbDataAdapter(strSelectSQL, objConn)
                        ds = New DataSet()
                        ' Fill opens the connection itself when it is closed, so closing it after
                        ' each query still lets later tokens be looked up.
                        da.Fill(ds, "ADUsers")
                        objConn.Close()
                        dt = ds.Tables("ADUsers")
                        ' Exactly one row: the token is replaced by that user's Name and added as
                        ' resolved with the first column as its alias, provided that column is not
                        ' empty.
                        If (dt.Rows.Count > 0 And dt.Rows.Count < 2) Then
                            For Each dr In dt.Rows
                                strMailName = dr(0).ToString
                                If (Not String.IsNullOrEmpty(strMailName)) Then
                                    strDisName = dr("Name")

                                    AddRecipientToken(strDisName, True, strMailName)
                                End If

                            Next
                        ElseIf (dt.Rows.Count >= 2) Then
                            ' Several rows: a row whose Name equals the token exactly is taken
                            ' directly and clears bValidMailAddress, which skips the picker.
                            ' Otherwise each row with a non-empty first column is added to
                            ' strClassName as "Name [first column];" for the picker.
                            strDisName = dt.Rows(0)("Name") & " [" & dt.Rows(0)(0) & "]"

                            For Each dr2 In dt.Rows
                                strMailName = dr2(0).ToString
                                If (dr2("Name").ToString = linestr) Then
                                    bValidMailAddress = False
                                    AddRecipientToken(linestr, True, strMailName)

                                    Exit For
                                Else
                                    If Not String.IsNullOrEmpty(strMailName) Then
                                        strClassName = strClassName & dr2("Name") & " [" & dr2(0) & "];"
                                    End If

                                End If
                            Next
                            If strClassName.EndsWith(";") Then
                                strClassName.Remove(strClassName.Length - 1, 1)
                            End If

                        Else
                            ' No rows: the token is kept as typed and offered to the picker below.
                            strDisName = linestr
                        End If
                        If bValidMailAddress Then

                            ' And binds tighter than Or, so the picker opens when several rows
                            ' gave at least one listed candidate, or when no row matched. The
                            ' one-row case only records the resolved name in the result.
                            If (dt.Rows.Count >= 2) And strClassName.Contains(";") Or dt.Rows.Count = 0 Then

                                Dim CIDObject As New AddressSelectionDialog(strClassName, linestr)
                                CIDObject.ShowDialog()
                                ' OK without a selection adds nothing and sets
                                ' AppEnvironment.IsCancelClass. OK with a selection appends the
                                ' chosen entry as resolved. Any other result keeps the typed token
                                ' and appends it unresolved, in red.
                                If CIDObject.DialogResult = DialogResult.OK Then
                                    If Not CIDObject.HasSelection Then
                                        was &= ""

                                        AppEnvironment.IsCancelClass = True

                                    Else
                                        strDisName = CIDObject.SelectedEntry
                                        was &= strDisName & ";" : AddRecipientToken(strDisName, True)
                                    End If
                                    CIDObject.SelectedEntry = ""
                                    strClassName = ""
                                    CIDObject.Dispose()
                                    CIDObject = Nothing
                                Else
                                    strDisName = linestr
                                    strClassName = ""
                                    CIDObject.Dispose()


                                    was &= strDisName & ";"
                                    AddRecipientToken(strDisName, False)
                                End If
                            Else
                                was &= strDisName & ";"
                            End If
                        Else
                            strClassName = ""
                            strDisName = linestr
                            was &= strDisName & ";"
                        End If
                        ds = Nothing
                        dt = Nothing
                    End If
                Next

                ' Drops the single trailing ';' so the result is a plain ';'-joined list.
                If Not String.IsNullOrEmpty(was) Then
                    If was.EndsWith(";") Then
                        was = was.Remove(was.Length - 1, 1)
                    End If
                End If
            End If
        Catch ex As Exception
            was = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "RetrieveActiveDirectoryUsers()", ex.Message)
        Finally
            If objConn IsNot Nothing Then
                objConn.Dispose()
            End If
        End Try
        Return was
    End Function

    ''' <summary>
    ''' One font instance reused on every keystroke instead of creating a new font per key press.
    ''' </summary>
    Private ReadOnly TypingFont As New System.Drawing.Font("Arial", 10, FontStyle.Regular)
    ''' <summary>
    ''' Resets the selection style before each key press, so typed text comes out regular black
    ''' instead of taking the underline or red of the token before the caret.
    ''' </summary>
    Private Sub rtbToAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToAddressTextBox.KeyPress
        ToAddressTextBox.SelectionFont = TypingFont
        ToAddressTextBox.SelectionColor = Color.Black
    End Sub
    Public Function ValidateRecipients(ByVal rtbToAddress As RichTextBox, ByRef getMailAddress As String) As Boolean
        Dim boolValidityCheck As Boolean = False
        Dim Stringarray As String() = New String(-1) {}
        Dim selectionText As String = ""
        Try
            selectionText = Trim(rtbToAddress.Text)
            If selectionText.EndsWith(";") = True Then
                selectionText = selectionText.Remove(selectionText.Length - 1)
            End If

            If Not String.IsNullOrEmpty(selectionText) Then
                Stringarray = selectionText.Split(";")
                For Count As Integer = 0 To Stringarray.GetUpperBound(0)
                    ' Reset for each entry, so every lookup starts from an empty address.
                    getMailAddress = ""
                    If Not String.IsNullOrEmpty(Stringarray(Count)) Then
                        If IsValidMailAddress(Stringarray(Count).Trim) Then
                            getMailAddress = Stringarray(Count).Trim
                        Else
                            Dim idClassObj As New ActiveDirectory("Admin Report Kit for SharePoint 2007", "Admin Report Kit for SharePoint 2007", AppEnvironment.ApplicationPath & "\log\arksperrorlog.txt")
                            idClassObj.GetEMailAddressForADObjects(Stringarray(Count).Trim, getMailAddress)
                        End If
                        Stringarray(Count) = getMailAddress
                    Else
                        Stringarray(Count) = String.Empty
                    End If
                    If Not IsValidMailAddress(Stringarray(Count)) Then
                        Stringarray(Count) = String.Empty
                    End If
                Next
                boolValidityCheck = True
            Else
                boolValidityCheck = False
            End If
            getMailAddress = ""
            For Count As Integer = 0 To Stringarray.GetUpperBound(0)
                If String.IsNullOrEmpty(Stringarray(Count)) Then
                    boolValidityCheck = False
                Else
                    If Count = 0 Then
                        getMailAddress &= Stringarray(Count)
                    Else
                        getMailAddress &= ";" & Stringarray(Count)
                    End If
                End If
            Next
        Catch ex As Exception
            ' An exception clears the address list after logging, and the Finally block returns
            ' whatever the flag held at that moment.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "GetAndValidateEmailAddress", ex.Message)
            getMailAddress = ""
        Finally
            ValidateRecipients = boolValidityCheck
        End Try
    End Function
    Public Function IsValidMailAddress(ByVal pstrMailAddress As String) As Boolean
        Dim isValid As Boolean = False
        Dim Stringarray As String() = New String(-1) {}
        Try
            isValid = System.Text.RegularExpressions.Regex.IsMatch(pstrMailAddress, "^(?("")("".+?""@)|(([0-9a-zA-Z]((\.(?!\.))|[-!#\$%&'\*\+/=\?\^`\{\}\|~\w])*)(?<=[0-9a-zA-Z])@))(?(\[)(\[(\d{1,3}\.){3}\d{1,3}\])|(([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,6}))$")

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "IsValidMailAddress", ex.Message)
            isValid = False
        Finally
            IsValidMailAddress = isValid
        End Try
    End Function
    ' Page Setup: edits the report's paper, orientation and margins.
    Private Sub PageSetupButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The page-setup dialog edits a PageSettings built from the report's margins, orientation
        ' and paper size. Only OK copies the three values back, so a cancel leaves the report's
        ' values in place.
        Dim settings As New PageSettings
        settings.Margins = ReportManager.CurrentReport.MarginsPaper
        settings.Landscape = ReportManager.CurrentReport.IsLandscape
        settings.PaperSize = ReportManager.CurrentReport.PaperSize
        PrinterPageSetup.PageSettings = settings
        If PrinterPageSetup.ShowDialog() = DialogResult.OK Then
            ReportManager.CurrentReport.MarginsPaper = settings.Margins
            ReportManager.CurrentReport.IsLandscape = settings.Landscape
            ReportManager.CurrentReport.PaperSize = settings.PaperSize
        End If
    End Sub
End Class
