' Shows a license status dialog that also lets the user register, open the license agreement,
' launch an upgrade target and move the application data folder. The parameterized constructor
' stores the license manager, paths and callbacks, then calls RefreshHeader. RefreshHeader fills
' the title and banner and, in its Finally block, calls SetLicenseInfo. SetLicenseInfo reads the
' license values into the form's fields and writes formatted runs into the rich text box according
' to the activation code. Successful registration re-runs SetLicenseInfo and raises activation,
' and a folder change reports the old and new paths to the caller's handler.
Option Explicit On

Imports System.IO
Imports Licensing
Imports Licensing.SetupHelpers

Namespace LicenseDialogs
Public Class LicenseForm
#Region " Internal Declarations "
    ''' <summary>
    ''' These string fields and ksn are passed to ReadWriteConfig in SetLicenseInfo and are then
    ''' read back to build the license summary, so their values are only meaningful after that call.
    ''' </summary>
    Dim Ver As String = ""
    Dim PRDNme As String = ""
    Dim ActCde As String = ""
    Dim LicenseeName As String = ""
    Dim InDys As String = ""
    Dim Matces As String = ""
    ''' <summary>
    ''' Printed as a whole number in red in both timed branches, and also passed to
    ''' BuildCommandLine.
    ''' </summary>
    Dim ksn As Short
    Dim baseseats As String = ""
    Dim prmtnseats As String = ""
    Dim P As String = ""
    Dim Cmpy As String = ""
    Dim Mnths As String = ""
    Dim DtsAvbl As String = ""
    Dim Prmtn As String = ""
    Dim approvedDevices As String = ""
    Dim Devices As String = ""
    Dim slurpStr As String = ""
    Dim InstallDrive As String = ""
    Dim DataFolder As String = ""

    ''' <summary>
    ''' Only the parameterized constructor sets this; the parameterless constructor leaves it
    ''' Nothing, so RefreshHeader and SetLicenseInfo depend on the other constructor having run.
    ''' </summary>
    Private LicensingService As LicenseManager
    ''' <summary>
    ''' Called with the old and new data folder when the user picks a different one; when it is
    ''' Nothing, only the text box changes and CurrentAppDataFolder keeps its old value.
    ''' </summary>
    Private EditedAppDataFolder As LicenseManager.AppDataMovedHandler
    Private CurrentAppDataFolder As String = ""
    ''' <summary>
    ''' When True, the Shown handler displays the folder tooltip for 3000 ms.
    ''' </summary>
    Private ShowHintOnOpen As Boolean = False
    Private componentName As String = ""

#End Region

#Region " Public Constructors/Methods "

    ''' <summary>
    ''' Designer constructor; it builds the controls but sets no license state.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fields and the data folder are set before RefreshHeader because that call writes
    ''' InstallDrive and CurrentAppDataFolder into the text boxes and loads license data through
    ''' LicensingService.
    ''' </summary>
    Public Sub New(ByVal licService As LicenseManager, _
                   ByVal AllowUpgrade As Boolean, _
                   ByVal secImage As Object, _
                   ByVal installPath As String, _
                   ByVal dataPath As String, _
                   ByVal appDataFolder As String, _
                   ByVal componentName As String, _
                   ByVal showFolderHint As Boolean, _
                   ByVal appDataMoved As LicenseManager.AppDataMovedHandler, _
                   ByVal onActivated As LicenseManager.ActivationCallback _
        )

        Me.New()

        EditedAppDataFolder = appDataMoved
        ' Assigned on SetupHelpers rather than on the form, so the activation callback is held
        ' outside this instance.
        SetupHelpers.ProgressCallbackHandler = onActivated
        CurrentAppDataFolder = appDataFolder
        ShowHintOnOpen = showFolderHint
        Me.componentName = componentName
        LicensingService = licService
        InstallDrive = installPath
        DataFolder = dataPath
        LicensingService.SetDataFolder(dataPath)
        ' A non-image object throws InvalidCastException, which is caught so the designer logo
        ' stays; Nothing passes the cast and clears the logo.
        Try
            LogoPictureBox.Image = CType(secImage, System.Drawing.Image)
        Catch tce As Exception
        End Try
        RefreshHeader()
        'no changes required for unlimited license.
        'so why to show upgrade option
        If AllowUpgrade = True AndAlso Not LicensingService.IsActivated Then
            CloseButton.Text = "Cancel"
            CloseButton.Font = New Font(Me.Font, FontStyle.Bold)
        End If

    End Sub

#End Region

#Region " Help Methods "

    ''' <summary>
    ''' Public so the caller can redraw the dialog. An exception stops the remaining header
    ''' assignments, but the Finally still runs SetLicenseInfo, so the license text is filled either
    ''' way.
    ''' </summary>
    Public Sub RefreshHeader()
        Try
            Dim reserved As String = ""
            ' Only the reserved output is used; BuildCommandLine fills it and it is appended to
            ' the window title.
            SetupHelpers.BuildCommandLine(SetupHelpers.PackageName, "", "", "", _
                                       "", 0, reserved, "", "")
            Me.Text = InfUserLblTit + reserved

            BannerLabel.Text = SetupHelpers.AppTitle + PRDNme + InfUserLblPrad + SetupHelpers.PackageVersion
            CopyrightLabel.Text = SetupHelpers.ProductCode + AbtBoxLblCRWhrs

            ProgramFilesBox.Text = InstallDrive
            ProgramDataBox.Text = CurrentAppDataFolder

        Catch ex As Exception
        Finally
            SetLicenseInfo()
        End Try
    End Sub

    ''' <summary>
    ''' The method writes through SelectedText, which inserts at the caret using the current
    ''' SelectionFont and SelectionColor. Each color or font must therefore be set before the text
    ''' it styles. An empty or blank ActCde takes priority over the activation check, then
    ''' activation is tested, then the specific codes.
    ''' </summary>
    Private Sub SetLicenseInfo()
        Dim tmpStr As String = ""

        'Get the base font 
        Dim fntBase As Font = AgreementButton.Font
        'Bold font         
        Dim fntBold As New Font(fntBase, FontStyle.Bold)

        Try
            LicensingService.LoadProductInfo(3, SetupHelpers.ProductId, SetupHelpers.WorkFolder, _
                            SetupHelpers.PackageName, SetupHelpers.PackageVersion, "", "", "", "", 0, "")
            SetupHelpers.ReadWriteConfig(SetupHelpers.ProductId, SetupHelpers.ConfigSection _
                         , SetupHelpers.WorkFolder _
                         , SetupHelpers.PackageName _
                         , SetupHelpers.PackageVersion _
                         , "" _
                         , "" _
                         , Ver _
                         , Mnths _
                         , DtsAvbl _
                         , Prmtn _
                         , ActCde _
                         , LicenseeName _
                         , InDys _
                         , ksn _
                         , "" _
                         , Matces _
                         , "" _
                         , "" _
                         , "" _
                         , baseseats _
                         , "" _
                         , prmtnseats _
                         , P _
                         , Cmpy _
                         , approvedDevices _
                         , Devices _
                         , slurpStr _
                        )
            ' Clears earlier output so that repeated calls, such as after registration, do not
            ' pile up text.
            LicenseInfoRichBox.Text = ""

            Dim IsActive As String = ""
            Dim SerialNumber As String = ""

            ' Fills IsActive and SerialNumber; only IsActive is used, in the timed basic branch.
            SetupHelpers.BuildCommandLine(SetupHelpers.PackageName, _
                                      SetupHelpers.AppTitle, _
                                      "", _
                                      Devices, _
                                      approvedDevices, _
                                      ksn, _
                                      "", _
                                      IsActive, _
                                      SerialNumber)
            Dim strwarn As String
            If ActCde Is Nothing OrElse ActCde.Trim() = "" Then
                LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                LicenseInfoRichBox.SelectedText = AbtBoxLblNoLic
                LicenseInfoRichBox.SelectedText = AbtBoxLblTryVer
            ElseIf LicensingService.IsActivated Then
                LicenseInfoRichBox.Text = ""
                strwarn = AbtBoxNmeLic + LicenseeName + """.  "
                LicenseInfoRichBox.SelectionFont = fntBold
                LicenseInfoRichBox.SelectionColor = Color.Red
                LicenseInfoRichBox.SelectedText = strwarn

                strwarn = " " + AbtBoxWrrntBgn
                strwarn += AbtBoxWrrntEnd


                LicenseInfoRichBox.SelectionFont = fntBase
                LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                LicenseInfoRichBox.SelectedText = strwarn
            Else


                ' These four codes share the licensee summary; the timed code also writes a day
                ' counter first, and the network code uses a longer layout.
                If ActCde = SetupHelpers.ActCodeStandard _
                    Or ActCde = SetupHelpers.ActCodeSite _
                    Or ActCde = SetupHelpers.ActCodeTimed _
                    Or ActCde = SetupHelpers.ActCodeNetwork Then


                    If ActCde = SetupHelpers.ActCodeTimed Then
                        LicenseInfoRichBox.SelectionFont = fntBold
                        LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                        LicenseInfoRichBox.SelectedText = SetupHelpers.DaysTextStart

                        LicenseInfoRichBox.SelectionColor = Color.Red
                        ' The integer is implicitly converted to text; for example, an offset of
                        ' 12 is inserted as "12" in red between the start and middle phrases.
                        LicenseInfoRichBox.SelectedText = CInt(LicensingService.GetEntryOffset())

                        LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                        LicenseInfoRichBox.SelectedText = SetupHelpers.DaysTextMiddle

                        LicenseInfoRichBox.SelectionColor = Color.Red
                        LicenseInfoRichBox.SelectedText = CInt(ksn)

                        LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                        LicenseInfoRichBox.SelectedText = SetupHelpers.DaysTextEnd

                    End If

                    ' Empty P and Cmpy are replaced with defaults before composing. The order is
                    ' licensee, the optional slurpStr block, company, prmtnseats, P, baseseats,
                    ' then Matces and InDys. An empty slurpStr drops its InfoOpen/InfoClose
                    ' wrapper.
                    If ActCde = SetupHelpers.ActCodeNetwork Then
                        If P = "" Then P = IntVerStrWrrntBglft
                        If Cmpy = "" Then Cmpy = SetupHelpers.DefaultCompany
                        tmpStr = AbtBoxLblLicto + LicenseeName
                        If slurpStr <> "" Then
                            tmpStr = tmpStr + SetupHelpers.InfoOpen + slurpStr + SetupHelpers.InfoClose
                        End If

                        tmpStr = tmpStr + SetupHelpers.FieldSeparator + Cmpy + SetupHelpers.LineSeparator + prmtnseats _
                            + SetupHelpers.FieldSeparator + P + SetupHelpers.LineSeparator + baseseats _
                            + SetupHelpers.SectionSeparator + Matces + SetupHelpers.FieldSeparator + InDys
                    Else
                        tmpStr = AbtBoxLblLicto + LicenseeName
                        If slurpStr <> "" Then
                            tmpStr = tmpStr + SetupHelpers.InfoOpen + slurpStr + SetupHelpers.InfoClose
                        End If

                        tmpStr = tmpStr + SetupHelpers.SectionSeparator + Matces + SetupHelpers.FieldSeparator + InDys

                    End If

                    ' The timed code gets the view caption and the other three codes get
                    ' "Upgrade". Tag is set alongside Text because UpgradeClick launches whatever
                    ' Tag holds.
                    UpgradeButton.Text = IIf(ActCde = SetupHelpers.ActCodeTimed, AbtBoxBtnViewLic, "Upgrade")
                    UpgradeButton.Tag = InfUserRnleg
                    LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    LicenseInfoRichBox.SelectedText = tmpStr

                ElseIf ActCde = SetupHelpers.ActCodeTimedBasic Then
                    LicenseInfoRichBox.SelectionFont = fntBold
                    LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    LicenseInfoRichBox.SelectedText = SetupHelpers.DaysTextStart

                    LicenseInfoRichBox.SelectionColor = Color.Red
                    LicenseInfoRichBox.SelectedText = CInt(LicensingService.GetEntryOffset())

                    LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    LicenseInfoRichBox.SelectedText = SetupHelpers.DaysTextMiddle

                    LicenseInfoRichBox.SelectionColor = Color.Red
                    LicenseInfoRichBox.SelectedText = CInt(ksn)

                    LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    LicenseInfoRichBox.SelectedText = SetupHelpers.DaysTextEnd

                    tmpStr = AbtBoxLblLicto + LicenseeName + SetupHelpers.FieldSeparator + InDys + IsActive

                    LicenseInfoRichBox.SelectedText = tmpStr

                    UpgradeButton.Text = AbtBoxBtnViewLic
                    UpgradeButton.Tag = InfUserRnleg
                End If

            End If
            ' Checked only when no exception occurs; the button is enabled only if the agreement
            ' file exists beside the executable.
            AgreementButton.Enabled = File.Exists(Path.Combine(Application.StartupPath, LicenseAgreementFile))
        Catch ex As Exception
            ' The error label and message are appended after any text already written before the
            ' failure.
            LicenseInfoRichBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            LicenseInfoRichBox.SelectedText = InfUserLblPd
            LicenseInfoRichBox.SelectionColor = Color.Red
            LicenseInfoRichBox.SelectedText = ex.Message
        End Try

    End Sub
#End Region

#Region " Event Handlers "


    Private Sub BtnLicenseAgreement(ByVal sender As Object, ByVal e As System.EventArgs) Handles AgreementButton.Click
        ' Shown modally with this form as owner.
        Dim objform As TextViewerForm = New TextViewerForm
        objform.ConfigureView()
        objform.ShowDialog(Me)
    End Sub

    Private Sub OnRegisterClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click
        Dim regFrm As RegistrationForm = New RegistrationForm()

        regFrm = New RegistrationForm()
        ' Only an OK result refreshes the license text and raises activation; any other result
        ' leaves the dialog unchanged.
        Dim rtc As DialogResult = regFrm.ShowDialog()
        regFrm.Close()

        If rtc = Windows.Forms.DialogResult.OK Then
            SetLicenseInfo()
            LicensingService.RaiseActivated()
        End If
    End Sub

    Private Sub UpgradeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpgradeButton.Click
        ' The target comes from Tag as set in SetLicenseInfo.
        System.Diagnostics.Process.Start(UpgradeButton.Tag)
    End Sub


    Private Sub cmdChangeFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeAppDataFolderButton.Click
        ' The picker opens at the folder currently shown. The change proceeds only on OK when the
        ' choice differs from the shown path, compared without regard to case.
        AppDataFolderDialog.SelectedPath = ProgramDataBox.Text


        If (AppDataFolderDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) AndAlso
            (Not String.Equals(ProgramDataBox.Text, AppDataFolderDialog.SelectedPath, StringComparison.InvariantCultureIgnoreCase)) Then
            Dim newFolder As String
            ' A choice that already ends with PathSeparator and componentName is kept. Any other
            ' choice gets componentName appended as a subfolder, so picking a parent folder yields
            ' parent\componentName.
            If AppDataFolderDialog.SelectedPath.EndsWith(PathSeparator & Me.componentName, StringComparison.InvariantCultureIgnoreCase) Then
                newFolder = AppDataFolderDialog.SelectedPath
            Else
                newFolder = System.IO.Path.Combine(AppDataFolderDialog.SelectedPath, Me.componentName)
            End If

            ' Updated before the handler runs, so the box shows the new folder even if the handler
            ' throws.
            ProgramDataBox.Text = newFolder

            If Not EditedAppDataFolder Is Nothing Then
                Try
                    ' The handler receives the old path first. Its exceptions are ignored, and the
                    ' Finally still records the new folder so the next change reports it as the
                    ' old one.
                    EditedAppDataFolder(Me.CurrentAppDataFolder, newFolder)
                Catch ex As Exception
                Finally
                    Me.CurrentAppDataFolder = newFolder
                End Try
            End If
        End If
    End Sub

    Private Sub ShowBaloon(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        If ShowHintOnOpen Then
            ' The text becomes the button's hover tooltip and is also popped up immediately for
            ' 3000 ms.
            AppDataToolTip.SetToolTip(ChangeAppDataFolderButton, AbtBoxTtTxt)
            AppDataToolTip.Show(AbtBoxTtTxt, ChangeAppDataFolderButton, 3000)
        End If
    End Sub

#End Region
End Class
End Namespace
