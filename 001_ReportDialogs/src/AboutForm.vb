' Shows product identity, installation folders and license status, and lets the user read the
' license text, open a purchase or upgrade page, or activate the product. The constructor stores
' the Start-button flag, and Load later reads it to choose between Start and Close. Load fills the
' labels and, for an "About" title, builds the license panel; a successful activation rebuilds it.
' On closing, the dialog result is Cancel for an expired, code "0" or unnamed license and OK
' otherwise.
Imports Pelvera.ARKSP
Imports Pelvera.ARKSP.UIManagement
Imports System.IO

Public Class AboutForm

    ''' <summary>
    ''' Does nothing when License.txt is missing from the identity's folder; otherwise shows
    ''' LicenseForm modally and disposes it after the user closes it.
    ''' </summary>
    Private Sub LicenseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LicenseButton.Click
        Dim objLicWin As LicenseForm
        If Not System.IO.File.Exists(AppPaths.AppPaths.GetAppIdentity().FolderPath & "\" & "License.txt") Then
            Exit Sub
        End If
        objLicWin = New LicenseForm
        objLicWin.ShowDialog()
        objLicWin.Close()
        objLicWin.Dispose()
        objLicWin = Nothing
    End Sub

    Private Sub UpgradeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpgradeButton.Click
        ' The Tag holds the address that ShowLicenseInfo assigns for license codes "1" through
        ' "4".
        Process.Start(UpgradeButton.Tag)
    End Sub

    ''' <summary>
    ''' Set by the constructor before Load runs; true shows Start and hides Close, false does the
    ''' reverse.
    ''' </summary>
    Dim showStartButton As Boolean

    ''' <summary>
    ''' An expired license takes precedence over the type code. Code "1" shows the evaluation days
    ''' and the 100-record limit. Code "3" also shows the days and adds "(Evaluation Version)" to
    ''' the main form title. Codes "2" and "4" set the title without that suffix and call
    ''' CheckLicenseFile(True). Any other code writes a message only when the type name is empty.
    ''' </summary>
    Private Sub ShowLicenseInfo()
        Me.CopyRightLabel.Text = AppPaths.AppPaths.GetAppIdentity().CopyrightText & vbCrLf & "Email: support@pelvera.example   Web: www.pelvera.example"
        ' Cleared first because activation calls this method again, so earlier text must not
        ' remain.
        Me.LicenseTextBox.Clear()
        If AppPaths.AppPaths.GetAppIdentity().IsExpired = True Then
            Me.LicenseTextBox.SelectionColor = Color.Red
            AppendBoldText(Me.LicenseTextBox, "Your " & AppPaths.AppPaths.GetAppIdentity().LicenseTypeName & " has expired." & vbCrLf & vbCrLf)
            LicenseTextBox.AppendText("Please purchase the product to continue using the software by clicking the 'Purchase' button." & vbCrLf + vbCrLf + "Click 'Activate' button to activate the product if you have the valid license.")
            Me.UpgradeButton.Text = "&Purchase..."
            Me.StartButton.Visible = False
            CloseButton.Visible = True
            Me.Refresh()
        Else
            Select Case AppPaths.AppPaths.GetAppIdentity().LicenseTypeCode
                Case "1"
                    Call ShowEvaluationDays()
                    LicenseTextBox.AppendText(vbCrLf + vbCrLf)
                    LicenseTextBox.AppendText("License Type: " & AppPaths.AppPaths.GetAppIdentity().LicenseTypeName & vbCrLf + vbCrLf)
                    LicenseTextBox.AppendText(AppPaths.AppPaths.GetAppIdentity().LicenseMessage & "This evaluation version exports and prints only the first 100 records.")
                    Me.UpgradeButton.Text = "&Purchase..."
                    Me.UpgradeButton.Tag = "http://www.pelvera.example"
                Case "2", "3", "4"
                    ' Codes "2", "3" and "4" share this branch; only "3" is treated as an
                    ' evaluation here, and all three then append the licensee details below.
                    If AppPaths.AppPaths.GetAppIdentity().LicenseTypeCode = "3" Then
                        Me.UpgradeButton.Text = "&Purchase..."
                        Me.UpgradeButton.Tag = "http://www.pelvera.example"
                        Call ShowEvaluationDays()
                        LicenseTextBox.AppendText(vbCrLf + vbCrLf)
                        My.Forms.MainForm2.Text = AppPaths.AppPaths.GetAppIdentity().ProductName & " (" & AppPaths.AppPaths.GetAppIdentity().ProductShortName & ") " + "v" + AppPaths.AppPaths.GetAppIdentity().Version & " " & AppPaths.AppPaths.GetAppIdentity().Edition & " (Evaluation Version)"
                    Else
                        Me.UpgradeButton.Text = "&Upgrade..."
                        Me.UpgradeButton.Tag = "http://www.pelvera.example"
                        My.Forms.MainForm2.Text = AppPaths.AppPaths.GetAppIdentity().ProductName & " (" & AppPaths.AppPaths.GetAppIdentity().ProductShortName & ") " + "v" + AppPaths.AppPaths.GetAppIdentity().Version & " " & AppPaths.AppPaths.GetAppIdentity().Edition
                        AppGlobals.AppInfo.CheckLicenseFile(True)
                    End If
                    Me.LicenseTextBox.AppendText("License Type: " & AppPaths.AppPaths.GetAppIdentity().LicenseTypeName & vbCrLf + vbCrLf + "This product is licensed to: " & vbCrLf + AppPaths.AppPaths.GetAppIdentity().LicensedTo & vbCrLf + vbCrLf + AppPaths.AppPaths.GetAppIdentity().LicenseMessage)
                Case Else
                    ' For an unrecognised code with a non-empty type name, the box stays empty and
                    ' the buttons stay as Load set them.
                    If AppPaths.AppPaths.GetAppIdentity().LicenseTypeName = "" Then
                        LicenseTextBox.AppendText("Unable to retrieve license type." & vbCrLf + vbCrLf & "Please uninstall and reinstall the application in the same machine or contact technical support at support@pelvera.example with the product name and version to obtain the correct license file.")
                        Me.StartButton.Visible = False
                        CloseButton.Visible = True
                    End If
            End Select
        End If
        ' Recomputed on every call so the button matches the file's presence after an activation.
        LicenseButton.Enabled = System.IO.File.Exists(AppPaths.AppPaths.GetAppIdentity().FolderPath & "\" & "License.txt")
    End Sub

    ''' <summary>
    ''' Moves the caret to the end and makes bold the selection font, so the appended text is bold.
    ''' It then restores the control's normal font, so later AppendText calls are not bold.
    ''' </summary>
    Public Sub AppendBoldText(ByRef rtftexts As RichTextBox, ByVal headertext As String)

        rtftexts.SelectionStart = rtftexts.TextLength
        rtftexts.SelectionFont = New Font(rtftexts.Font, FontStyle.Bold)
        rtftexts.AppendText(headertext)
        rtftexts.SelectionStart = rtftexts.TextLength
        rtftexts.SelectionFont = rtftexts.Font
    End Sub
    Private Sub AboutForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' All three tests are evaluated; any one of them gives Cancel. For example, an expired
        ' license returns Cancel whatever its type code is.
        If AppPaths.AppPaths.GetAppIdentity().IsExpired = True Or AppPaths.AppPaths.GetAppIdentity().LicenseTypeCode = "0" Or AppPaths.AppPaths.GetAppIdentity().LicenseTypeName = "" Then
            Me.DialogResult = DialogResult.Cancel
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub AboutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If showStartButton = True Then
            StartButton.Visible = True
            CloseButton.Visible = False
        Else
            StartButton.Visible = False
            CloseButton.Visible = True
        End If
        ProgramFilesTextBox.Text = AppPaths.AppPaths.ProgramFilesFolder
        ProgramDataTextBox.Text = AppPaths.AppPaths.ApplicationDataFolder
        ProductLabel.Text = AppPaths.AppPaths.GetAppIdentity().ProductName & " (" & AppPaths.AppPaths.GetAppIdentity().ProductShortName & ") " & AppPaths.AppPaths.GetAppIdentity().Edition & vbCrLf & "Version: " & AppPaths.AppPaths.GetAppIdentity().Version
        ' The license panel is built only when the title begins with "About"; otherwise the box
        ' keeps its designer content.
        If Me.Text.StartsWith("About") Then
            Call ShowLicenseInfo()
        End If
    End Sub

    Private Sub ActivateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateButton.Click
        ' Rebuilds the panel only when activation reports success, so the new license type, title
        ' and buttons appear at once.
        If AppPaths.AppPaths.ActivateProduct(True) Then
            Call ShowLicenseInfo()
        End If
    End Sub

    ''' <summary>
    ''' Only stores the flag, because the controls' visibility is decided later in Load.
    ''' </summary>
    Sub New(ByRef load As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        showStartButton = load
    End Sub

    ''' <summary>
    ''' Assigning Text replaces the box's contents, so callers append their own text after this
    ''' runs. The method builds "You are on day N of your M day evaluation period." in bold, with
    ''' the two numbers in red and the fixed words in black. After each append, the selection starts
    ''' at the length of the text before the new piece and runs to the end. For example, with day
    ''' "5", "You are on day " is 15 characters, so "5" is selected from 15 and coloured red, and "
    ''' of your " starts at 16.
    ''' </summary>
    Private Sub ShowEvaluationDays()
        LicenseTextBox.Text = "You are on day "
        LicenseTextBox.SelectAll()
        LicenseTextBox.SelectionFont = New Font(Me.LicenseTextBox.Font, FontStyle.Bold)
        LicenseTextBox.SelectionColor = Color.Black
        LicenseTextBox.AppendText(AppPaths.AppPaths.GetAppIdentity().EvaluationDay)
        LicenseTextBox.Select(Len("You are on day "), Len(LicenseTextBox.Text))
        LicenseTextBox.SelectionFont = New Font(Me.LicenseTextBox.Font, FontStyle.Bold)
        LicenseTextBox.SelectionColor = Color.Red

        LicenseTextBox.AppendText(" of your ")
        LicenseTextBox.Select(Len("You are on day " & AppPaths.AppPaths.GetAppIdentity().EvaluationDay), Len(LicenseTextBox.Text))
        LicenseTextBox.SelectionFont = New Font(Me.LicenseTextBox.Font, FontStyle.Bold)
        LicenseTextBox.SelectionColor = Color.Black

        LicenseTextBox.AppendText(AppPaths.AppPaths.GetAppIdentity().EvaluationPeriodDays)
        LicenseTextBox.Select(Len("You are on day " & AppPaths.AppPaths.GetAppIdentity().EvaluationDay & " of your "), Len(LicenseTextBox.Text))
        LicenseTextBox.SelectionFont = New Font(Me.LicenseTextBox.Font, FontStyle.Bold)
        LicenseTextBox.SelectionColor = Color.Red

        LicenseTextBox.AppendText(" day evaluation period.")
        LicenseTextBox.Select(Len("You are on day " & AppPaths.AppPaths.GetAppIdentity().EvaluationDay & " of your " & AppPaths.AppPaths.GetAppIdentity().EvaluationPeriodDays), Len(LicenseTextBox.Text))
        LicenseTextBox.SelectionFont = New Font(Me.LicenseTextBox.Font, FontStyle.Bold)
        LicenseTextBox.SelectionColor = Color.Black
    End Sub
End Class
