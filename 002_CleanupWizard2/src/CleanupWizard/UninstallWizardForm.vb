' Hosts a Windows Forms wizard. On load it builds a WizardNavigator over ContainerPanel, giving it
' one SharedState and the form itself as the IWizardActivator. Back and Next clicks are passed to
' the navigator by key, and its ViewActivated event sets the banner text and which buttons are
' enabled. Finish starts the cleanup and holds the form open through m_isFinish until Activate
' moves to "finish", stores UninstallProduct on the application and closes with OK.
Imports System.ComponentModel
Imports [Shared]
Imports Navigation
Imports CleanupWizard2
Imports AppHost
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Namespace CleanupWizard
Public Class UninstallWizardForm
    Inherits System.Windows.Forms.Form
    Implements IWizardActivator
#Region "Constructor"
    Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region
#Region "IsFinish"
    ''' <summary>
    ''' This one state object goes to the navigator and on to each view, and Activate later reads
    ''' UninstallProduct from it.
    ''' </summary>
    Private m_uninstallWizardReport As SharedState = New SharedState
    'Holds the flag to cancel the task.
    Private m_isFinish As Boolean = True
#End Region
#Region "Events"
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' Passes the move to the navigator by key; Activate uses the same call with "finish".
        Navigator.Navigate("next")
    End Sub
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        Navigator.Navigate("back")
    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskCancelButton.Click
        ' The form closes only when the navigator allows it, and a Cancel result still makes
        ' FormClosing ask the user to confirm.
        If Navigator.CanCancel() Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub
    Private Sub FinishButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinishButton.Click
        Try
            ' The flag is cleared before cleanup starts so the window cannot be closed while it
            ' runs; the cast holds because OnLoad always assigns a WizardNavigator.
            m_isFinish = False ' Set the isFinish flag false
            CType(Navigator, WizardNavigator).RunCleanup()     'Call the cleanup process
        Catch ex As Exception
            ' On failure, closing is allowed again so the user is not locked in.
            m_isFinish = True
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanupUninstallWizard", "FinishButton_Click", ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Try
            ' The form passes itself as the IWizardActivator, which the navigator hands on to the
            ' CleanupProcess view.
            Navigator = New WizardNavigator(ContainerPanel, m_uninstallWizardReport, Me)
            Navigator.StartNavigation()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanupUninstallWizard", "OnLoad", ex.Message)
        Finally
            ' Finally makes the base Load event fire even when the navigator fails to start; such
            ' failures are only logged.
            MyBase.OnLoad(e)
        End Try
    End Sub
#Region "NavigationView_ViewActivated"
    Private Sub NavigationView_ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles Navigator.ViewActivated
        'Sets the banner title.
        BannerTitleLabel.Text = e.BannerTitle
        'Sets the banner description.
        BannerDescriptionLabel.Text = e.BannerDescription
        'Sets the Navigator button state.
        If Not e.View Is Nothing Then
            Dim view As IWizardViewTransition = e.View
            FinishButton.Enabled = view.SupportsFinish
            TaskCancelButton.Enabled = view.SupportsCancel
            BackButton.Enabled = view.SupportsBack
            NextButton.Enabled = view.SupportsNext
        Else ' No view active.
            BackButton.Enabled = False
            NextButton.Enabled = False
            FinishButton.Enabled = False
            TaskCancelButton.Enabled = True
        End If
    End Sub
#End Region
#Region "CleanupUninstallWizard_FormClosing"
    Private Sub CleanupUninstallWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not m_isFinish Then
            e.Cancel = True
            Return
        End If
        ' Any close not marked OK, including the Cancel button and the window's close box, asks
        ' for confirmation, and No, the default button, keeps the form open.
        If Me.DialogResult <> DialogResult.OK Then
            If MessageBox.Show(Strings.IDS_CLEANUP_CANCEL_MESSAGE, AdminReport.AppCommon.ProductFullTitle & " Uninstall Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region
#End Region
#Region "Methods"
    Public Shadows Sub Activate() Implements IWizardActivator.Activate
        Try
            ' When the navigator refuses the "finish" move, nothing changes and the form stays
            ' open.
            If Navigator.Navigate("finish") Then
                ' Closing must be allowed first, or FormClosing would cancel the Close below.
                m_isFinish = True 'Sets the finish flag true
                ' Invoke runs OnUninstallInvoked on the thread that owns the form and waits for
                ' it, so the application field holds UninstallProduct before the form closes.
                Invoke(New UninstallInvokeHandler(AddressOf Me.OnUninstallInvoked), m_uninstallWizardReport.UninstallProduct)
                ' An OK result skips the cancel confirmation in FormClosing.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ' Errors are logged and shown, and the Finally resets the cursor in every case.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanupUninstallWizard.IWizardClose", "Finish", ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        Finally : Cursor.Current = Cursors.Default
        End Try
    End Sub
    Public Delegate Sub UninstallInvokeHandler(ByVal uninstallInvoke As Boolean)
    Public Sub OnUninstallInvoked(ByVal uninstallInvoke As Boolean)
            My.Application._uninstallRequested = uninstallInvoke
    End Sub
#End Region
End Class
End Namespace
