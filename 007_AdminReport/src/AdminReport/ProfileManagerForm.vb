' Lets a user view, add and remove stored application-defined credential profiles shown in a list.
' When the form is shown, the list is filled from CredentialStore.AllProfiles.
' SetRemoveButtonState runs again after each add or remove, so Remove is enabled only while the
' list has items. Removal deletes each selected name from StoredCredential and from the list, and
' reloads the whole list from the store if any step failed. Closing the form clears the list.
Option Strict On
Option Explicit On

Imports Pelvera.Office.Application.WindowsManagement
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI


Namespace AdminReport
    Public Class ProfileManagerForm


        Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click

            ' The dialog is disposed when the Using block ends, so ProfileName is read inside it.
            ' This method itself only adds the returned name to the visible list.
            Using addForm As New AddProfileDialog
            If addForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim success As Boolean = True
                Try
                    ProfileList.Items.Add(addForm.ProfileName)
                Catch ex As Exception
                    MessageBox.Show("Unable to load stored user profiles" & vbCrLf & vbCrLf & ex.Message, "Add profile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    success = False
                End Try

                Me.Refresh()
                Me.SetRemoveButtonState()
            End If
            End Using
        End Sub

        Private Sub SetRemoveButtonState()
            Me.RemoveButton.Enabled = ProfileList.Items.Count > 0
        End Sub
        Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
            ' Removal needs at least one selection and a Yes confirmation. With nothing selected,
            ' the user gets a message instead.
            If ProfileList.SelectedItems.Count > 0 Then
                If MessageBox.Show("Are you sure you want to remove the selected user profile(s)?", "Remove profile", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Me.RemoveSelectedProfiles()
                    Me.SetRemoveButtonState()
                End If
            Else
                MessageBox.Show("Select a user profile to remove", "Remove profile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End Sub
        Private Function RemoveSelectedProfiles() As Boolean

            Dim success As Boolean = True
            Dim toDelete() As String = Nothing
            Try
                Try
                    ' The selected names are copied to a separate array first, because removing
                    ' items from ProfileList changes SelectedItems during the loop. With 3
                    ' selected, toDelete gets bounds 0 to 2.
                    Dim numSelected As Integer = ProfileList.SelectedItems.Count

                    ReDim toDelete(numSelected - 1)
                    ProfileList.SelectedItems.CopyTo(toDelete, 0)
                    For Each profileName As String In toDelete
                        ' Each profile is deleted from the store before it is removed from the
                        ' list, so a failed delete leaves its name shown. The failure is logged
                        ' and the loop goes on to the next name.
                        Try
                            StoredCredential.Delete(profileName, StoredCredentialType.ApplicationDefined)
                            ProfileList.Items.Remove(profileName)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Remove loop", ex.Message)
                            success = False
                        End Try
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Remove", ex.Message)
                    success = False
                End Try
            Finally
                If Not success Then
                    ' Refresh the list of user profiles since we dont know 
                    ' the state of the profile list
                    Me.PopulateStoredProfiles()
                End If
                toDelete = Nothing
            End Try

        End Function
        Private Sub ClearList()
            Try
                ProfileList.Items.Clear()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "ClearList", ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Loading waits until the form is shown. Any failure is logged, and the base OnShown still
        ''' runs.
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
            Try
                Me.Refresh()
                Me.PopulateStoredProfiles()
                Me.SetRemoveButtonState()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "OnShown", ex.Message)
            Finally
                MyBase.OnShown(e)
            End Try
        End Sub
        Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
            Try
                Me.ClearList()

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "OnClosed", ex.Message)
            Finally
                MyBase.OnClosed(e)
            End Try
        End Sub
        Private Sub PopulateStoredProfiles()
            Try
                ' Drawing of the list is frozen while it is cleared and refilled. The Finally
                ' block unfreezes it with a zero handle even if loading throws, which leaves an
                ' empty list in that case.
                UIManagement.LockWindowUpdate(ProfileList.Handle)
                ProfileList.Items.Clear()
                ProfileList.Items.AddRange(CredentialStore.AllProfiles())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileManagerDialog", "Load", ex.Message)
            Finally
                UIManagement.LockWindowUpdate(System.IntPtr.Zero)
                ProfileList.Refresh()
            End Try
        End Sub
    End Class
End Namespace
