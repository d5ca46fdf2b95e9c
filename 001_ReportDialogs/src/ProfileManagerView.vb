' Manages a wizard page that lists stored user profile names and lets the user add or remove them.
' Load rebuilds the list through SetProfileList and then calls UpdateControls, which keeps the
' Remove button in step with the item count. Adding takes a name from AddProfileDialog and appends
' it to the list. Removing deletes each selected name's generic stored credential before taking it
' off the list, and any failure during removal reloads the list from the profile catalog.
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.WindowsManagement
Imports Pelvera.Office.Application.Logging
Imports Pelvera.WizardControl

Partial Public Class ProfileManagerView
    Inherits FormView
    Implements Pelvera.Office.Application.UI.IWizardViewTransition

    ''' <summary>
    ''' Holds the settings object the constructor receives.
    ''' </summary>
    Private wizControl1 As ProfileManagerSettings

    Friend Sub New(ByVal key As String, ByRef wizControl As ProfileManagerSettings)
        MyBase.New(key)
        Me.wizControl1 = wizControl
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each transition flag returns True, so this page offers Back, Cancel, Finish and Next, and
    ''' asks for validation when going back.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Office.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Save and Validate add nothing and defer to FormView.
    ''' </summary>
    Public Overrides Sub Save()
        MyBase.Save()
    End Sub

    Public Overrides Function Validate() As Boolean
        Return MyBase.Validate()
    End Function

    ''' <summary>
    ''' Window updates are locked while the list is refilled and the buttons are updated. Errors are
    ''' only logged, and base Load runs in Finally even when filling fails.
    ''' </summary>
    Public Overrides Sub Load()
        Try

            GridDisplayFunctions2.LockWindowUpdate(Me.Handle.ToInt32)
            Me.Refresh()
            SetProfileList()
            UpdateControls()
            GridDisplayFunctions2.LockWindowUpdate(0)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Load", ex.Message)
        Finally
            MyBase.Load()
        End Try
    End Sub

#Region "List handling"

    ''' <summary>
    ''' Called after every list change, so an empty catalog leaves Remove disabled.
    ''' </summary>
    Private Sub UpdateControls()
        RemoveButton.Enabled = ProfileList.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Only the list entry is added here, and only when the dialog returns OK. Using disposes the
    ''' dialog on every path.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click

        Using dlg As New AppPaths.AddProfileDialog
        With dlg

            If (.ShowDialog(Me) = DialogResult.OK) Then
                Dim okay As Boolean = True
                Try

                    ProfileList.Items.Add(.ProfileName)
                Catch ex As Exception
                    MessageBox.Show("Unable to load stored user profiles" & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "Add profile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    okay = False

                End Try
                Me.Refresh()
                UpdateControls()
            End If
        End With
        End Using
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click

        ' An empty selection shows a hint instead of the confirmation prompt.
        If ProfileList.SelectedItems.Count > 0 Then
            If (MessageBox.Show("Are you sure you want to remove the selected user profile(s)?", "Remove profile", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                RemoveSelectedProfiles()
                UpdateControls()
            End If
        Else
            MessageBox.Show("Select a user profile to remove", "Remove profile", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    ''' <summary>
    ''' Selected names are copied into an array first because removing items while looping over
    ''' SelectedItems would change that collection mid-loop.
    ''' </summary>
    Private Function RemoveSelectedProfiles() As Boolean
        Dim selected As String() = Nothing
        Dim removed As Boolean = True
        Try

            Dim count As Integer
            Dim name As String

            count = ProfileList.SelectedItems.Count
            ' With three items selected, the upper bound is 2, giving slots 0 to 2.
            ReDim selected(count - 1)

            ProfileList.SelectedItems.CopyTo(selected, 0)

            For Each name In selected
                ' Each name has its own Try, so one failed delete does not stop the remaining
                ' names.
                Try

                    StoredCredential.Delete(name, StoredCredentialType.Generic)
                    ProfileList.Items.Remove(name)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Remove loop", ex.Message)
                    removed = False

                End Try

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Remove", ex.Message)
            removed = False

        Finally
            ' After any failure, the list is rebuilt from the catalog rather than left partly
            ' edited.
            If Not removed Then
                ' Something went wrong, get a fresh list of profile names
                SetProfileList()

            End If

            selected = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The list is cleared before AddRange so names never appear twice. The Finally block unlocks
    ''' updates and repaints even when loading fails.
    ''' </summary>
    Private Sub SetProfileList()
        Try
            GridDisplayFunctions2.LockWindowUpdate(CType(Me.ProfileList.Handle, System.IntPtr))

            Me.ProfileList.Items.Clear()
            Me.ProfileList.Items.AddRange(AppPaths.ProfileCatalog.ProfileNames())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Load", ex.Message)
        Finally
            GridDisplayFunctions2.LockWindowUpdate(IntPtr.Zero)
            Me.ProfileList.Refresh()
        End Try
    End Sub
#End Region
End Class
