' Hosts a report wizard in a dialog: on load it places a page container in a panel, wires Next and
' Back to the container's navigation, and lets the container's events toggle the buttons and
' banner text. A single RecordState, exposed as Context, is passed to the container and read again
' on Finish. There its Caption, Label and Order decide whether a permission check runs and whether
' the active page's tree selection is validated. When Finish succeeds, the caption and label are
' stored in AppEnvironment and the dialog result is set to OK. Closing with a Cancel result asks
' the user to confirm first.
Imports Pelvera.Office.Application.Logging
Imports UiFramework
Imports AppCore

Public Class WizardForm
    Inherits Form

    ''' <summary>
    ''' One RecordState instance serves the form's whole lifetime, and Context returns it, so the
    ''' container built in Load and the Finish handler work on the same object.
    ''' </summary>
    Private contextData As RecordState = New RecordState()
    ''' <summary>
    ''' WithEvents lets the three handlers near the end subscribe to the container's events; the
    ''' field stays Nothing until Load assigns it, which is why Next and Back test it first.
    ''' </summary>
    Private WithEvents WizardPage_Selection As QuickReportsWizardContainer

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The parameter is never read; the title is always the fixed product text followed by the
    ''' machine name.
    ''' </summary>
    Public Sub UpdateTitle(Optional ByVal value As Boolean = False)
        Text = "ARKSP Quick Reports Wizard" + " - " + Environment.MachineName.ToString
    End Sub

    Private Sub QuickReportsWizard_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a Cancel result prompts the user; Finish sets OK first, so a successful finish
        ' closes without asking, while answering No keeps the form open.
        If DialogResult = Windows.Forms.DialogResult.Cancel Then
            If MsgBox("Do you want to cancel from Quick Reports wizard?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, AppEnvironment.AppInfo().ProductName) = MsgBoxResult.Yes Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End If


    End Sub

    Private Sub QuickReportsWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failure while building or loading the page is logged and swallowed, which can leave
        ' WizardPage_Selection unset or only partly loaded.
        On Error GoTo L0
        WizardPage_Selection = New QuickReportsWizardContainer(Context)
        WizardPage_Selection.Parent = WizardContainerPanel
        WizardPage_Selection.LoadPage()
        Exit Sub
L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("QuickReportsWizard", "QuickReportsWizard_Load()", Err.Number & vbTab & Err.Description)

    End Sub

    Private Sub Next_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        If (Not WizardPage_Selection Is Nothing) Then
            WizardPage_Selection.MoveFocus(NavigationDirection.Forward)
            Me.Focus()
            ' After each forward step the focus lands on Finish, ready for the final click.
            FinishButton.Focus()
        End If
    End Sub

    Private Sub Back_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Back_Button.Click
        If (Not WizardPage_Selection Is Nothing) Then
            WizardPage_Selection.MoveFocus(NavigationDirection.Backward)
            Me.Focus()
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Finish_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinishButton.Click
        Dim ShowError As Boolean
        Dim ValidatePage1 As Boolean
        Dim ValidatePage2 As Boolean

        On Error GoTo L3
        Me.Cursor = Cursors.WaitCursor
        ShowError = False
        ValidatePage1 = True

        ' The flags start as ShowError False and ValidatePage1 True, and ValidatePage2 starts
        ' False as a VB Boolean default; outside the webapplication caption nothing here changes
        ' them.
        If Context.Caption.ToLower = "webapplication" Then
            Select Case (Context.Label)
                Case "Site Collection Features", "Site Collection Summary", "Site Collection Administrators", "Site Collection Quotas and Locks", "Page Visits", "Site Collection Workflow Templates", "Blocked File Types"
                    If (Context.Order = 1) Then
                        ShowError = True
                    End If
                    ValidatePage1 = True
                    ValidatePage2 = True
                ' An empty label leaves all flags as initialised.
                Case ""
                Case Else
                    ShowError = True
            End Select
        End If
        If ShowError = True Then
            Dim Message As String
            ' Example: caption "WebApplication", label "Page Visits" and Order 1 set ShowError. If
            ' CheckPermission returns "", ValidatePage1 becomes False and ValidatePage2 True, so
            ' Finish proceeds unless the active page is ReportSelectionPage. A non-empty message
            ' is shown instead and both flags become False.
            Message = AppEnvironment.CheckPermission()
            If Message <> "" Then
                MsgBox(Message, MsgBoxStyle.Exclamation, AppEnvironment.AppInfo().ProductName)
                ValidatePage1 = False
                ValidatePage2 = False
            Else
                ValidatePage1 = False
                ValidatePage2 = True
            End If
        End If

        ' Or evaluates both sides, so ActivePage().Name is always read here. An error jumps
        ' to L3.
        If ValidatePage1 = True Or WizardPage_Selection.ActivePage().Name = "ReportSelectionPage" Then
            ' The tree-view result overwrites whatever ValidatePage2 held, so whenever this branch
            ' runs, it alone decides whether Finish completes.
            If WizardPage_Selection.ActivePage().QuickReportsDataTreeView() = True Then
                ValidatePage2 = True
            Else
                ValidatePage2 = False
            End If
        End If

        If ValidatePage2 = True Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' UI settings are read from the active page before the caption and label are copied
            ' into AppEnvironment for later use.
            WizardPage_Selection.ActivePage().ReadUISettings()
            AppEnvironment.CurrentQuickReportsWizardId = Context.Caption
            AppEnvironment.CurrentQuickReportsDataId = Context.Label
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
' Errors are logged and the user is told; the wizard stays open.
L3:
        Me.Cursor = Cursors.Default
        ErrorLog.ActiveErrorLogWriter.WriteToLog("QuickReportsWizard", "Finish_Button_Click()", Err.Number & vbTab & Err.Description)
        MsgBox("Unable to finish the Quick Reports wizard.", MsgBoxStyle.Exclamation, AppEnvironment.AppInfo().ProductName)
    End Sub

    'The Back and next buttons are enabled and disabled based on the status of the wizard
    Private Sub WizardPage_Selection_OnActiveWizardPageEnterValidate(ByVal IsFirstPage As Boolean, ByVal IsFinalPage As Boolean, ByVal wizardpage As WizardPageBase) Handles WizardPage_Selection.OnActiveWizardPageEnterValidateEvent
        ' Runs on entering each page, so the buttons always match the current position in the
        ' wizard.
        Back_Button.Enabled = Not IsFirstPage
        NextButton.Enabled = Not IsFinalPage
        FinishButton.Enabled = IsFinalPage
    End Sub

    Private Sub WizardPage_Selection_OnActiveWizardPageChanged(ByVal oldPage As WizardPageBase, ByVal newPage As WizardPageBase) Handles WizardPage_Selection.OnActiveWizardPageChangedEvent
        BannerTitleLabel.Text = newPage.PageTitle
        BannerDescriptionLabel.Text = newPage.PageDescription
    End Sub

    ''' <summary>
    ''' Unlike the handler above, this one leaves Back unchanged when the finish page is entered.
    ''' </summary>
    Private Sub WizardPage_Selection_OnWizardFinishPageEnterValidate(ByVal IsFirstPage As Boolean, ByVal IsFinalPage As Boolean, ByVal wizardpage As WizardPageBase) Handles WizardPage_Selection.OnWizardFinishPageEnterValidateEvent
        NextButton.Enabled = Not IsFinalPage
        FinishButton.Enabled = IsFinalPage
    End Sub

    'Binding ARKSP Settings With UI -Starts
    Public ReadOnly Property Context() As RecordState
        Get
            ' Returns the field itself, so changes made through Context are seen by every holder
            ' of the reference.
            Return contextData
        End Get
    End Property
    'Binding ARKSP Settings With UI -Ends
End Class

''= Summary IWizardStep ========================================
'Each wizard page in the main windows wizard derives the methods of IWizardStep
'===================================================================
Public Interface IWizardStep
    Sub Activate()
    Sub Deactivate()
End Interface
