''' <summary>
''' Lets the user resolve a name that matched several entries or none. The load handler fills the
''' list from a semicolon-separated string given to the constructor. The OK handler turns the chosen
''' entries into ResolvedName, ResolvedEmail and UseChange, which the caller reads after the dialog
''' closes. Each list entry is expected to be a name followed by its email in square brackets, and
''' every newly seen name-email pair is cached in AppPaths.AppPaths.EmailByName. Both handlers log
''' errors instead of raising them, so the dialog stays open if OK fails.
''' </summary>
Public Class CheckNamesDialog

#Region "Variables"

    ''' <summary>
    ''' Results read by the caller after DialogResult.OK; with several selections ResolvedName holds
    ''' the names joined by semicolons.
    ''' </summary>
    Public ResolvedName As String = ""
    Public ResolvedEmail As String = ""
    Public NameMatches As ArrayList
    Public UseChange As Boolean = False
    ''' <summary>
    ''' Semicolon-separated candidate entries, each in the form "Name [mail]"; empty or null means
    ''' no match was found.
    ''' </summary>
    Private mMatchedNames As String
    Private mOriginalName As String
    Private mHandled As Boolean = False

#End Region

#Region "Constructor"

    Public Sub New(ByVal [_matcheNames] As String, ByVal [_originalName] As String)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        mMatchedNames = [_matcheNames]
        Me.mOriginalName = [_originalName]
    End Sub

#End Region

#Region "Control Events"

    '''' <summary>
    '''' Event invoked when OK button is clicked on CheckNames dialog
    '''' </summary>
    '''' <param name="sender">The sender object</param>
    '''' <param name="e">EventArgs</param>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles OkButton.Click

        ' Collects the selected names, each followed by a semicolon; the trailing semicolon is
        ' stripped after the loop.
        Dim [originalName] As String = ""
        Try
            'checks if option change to is selected and whether any names are selected from the list
            If ChangeOption.Checked = True Then
                'sets flag to true which indicates change to option is selected
                UseChange = True
                ' Without a selection the message is shown and the handler exits before
                ' DialogResult is set, so the dialog stays open.
                If NameList.SelectedItems.Count > 0 Then
                    If NameList.SelectedItems.Count = 1 Then
                        ' The name is the text before the first "[", trimmed, so "Name [mail]"
                        ' gives "Name". If an entry has no "[", IndexOf returns -1, Substring
                        ' throws, and the Catch logs it without closing.
                        ResolvedName = NameList.SelectedItem.ToString().Substring(0, NameList.SelectedItem.ToString().IndexOf("[")).Trim
                        'adds the executed from names to cache
                        If Not AppPaths.AppPaths.EmailByName.ContainsKey(ResolvedName) Then
                            ResolvedEmail = ""
                            ' The email is everything after "[". The last character is dropped
                            ' when a "]" is present, so "Name [mail]" gives "mail". ResolvedEmail
                            ' is only set for names not already cached, and an existing cache
                            ' entry is never overwritten.
                            ResolvedEmail = NameList.SelectedItem.ToString().Substring(NameList.SelectedItem.ToString().IndexOf("[") + 1)
                            If ResolvedEmail.Contains("]") Then
                                ResolvedEmail = ResolvedEmail.Remove(ResolvedEmail.Length - 1)
                            End If
                            AppPaths.AppPaths.EmailByName.Add(ResolvedName, ResolvedEmail)
                        End If
                    Else
                        ' Each selected entry is split the same way, and ResolvedEmail ends up
                        ' holding the email of the last uncached entry. For "A [a]" and "B [b]",
                        ' ResolvedName becomes "A;B".
                        For Each item In NameList.SelectedItems
                            Dim tempOrgName As String = ""
                            tempOrgName = item.ToString().Substring(0, item.ToString().IndexOf("[")).Trim
                            If Not AppPaths.AppPaths.EmailByName.ContainsKey(tempOrgName) Then
                                ResolvedEmail = ""
                                ResolvedEmail = item.ToString().Substring(item.ToString().IndexOf("[") + 1)
                                If ResolvedEmail.Contains("]") Then
                                    ResolvedEmail = ResolvedEmail.Remove(ResolvedEmail.Length - 1)
                                End If
                                AppPaths.AppPaths.EmailByName.Add(tempOrgName, ResolvedEmail)
                            End If
                            [originalName] &= item.ToString().Substring(0, item.ToString().IndexOf("[")).Trim & ";"
                        Next
                        If [originalName].EndsWith(";") Then
                            ResolvedName = [originalName].Remove([originalName].Length - 1)
                        End If
                    End If
                Else
                    MessageBox.Show("You must select a name if you want to choose from the list below.", AppPaths.AppPaths.GetAppIdentity().ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf DeleteOption.Checked = True Then
                'sets flag to false which indicates change to option is not selected
                UseChange = False
            End If
            'returns  DialogResult.OK
            Me.DialogResult = DialogResult.OK
            ' If neither option is checked, UseChange keeps its previous value and the dialog
            ' still closes with OK.
            Me.Close()
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "cmdOK_Click()", ex.Message)
        End Try

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Load the Names into the list
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CheckNamesDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sFirstMatch As String = ""
        'Split matchenames with semicolon
        Try
            MessageLabel.Text = ""
            If Not String.IsNullOrEmpty(Me.mMatchedNames) Then
                If (Me.mMatchedNames.Contains(";")) Then
                    ' The list is only filled when the string contains a semicolon, so a single
                    ' entry without one leaves the list empty. Empty pieces, such as the one after
                    ' a trailing semicolon, are skipped.
                    Dim names() As String = Me.mMatchedNames.Split(";"c)

                    If names.Length > 1 Then
                        MessageLabel.Text = "More than one matches found for name '" + Me.mOriginalName + "'"
                    End If
                    For Each name As String In Me.mMatchedNames.Split(";"c)
                        sFirstMatch = name
                        If Not String.IsNullOrEmpty(sFirstMatch) Then
                            NameList.Items.Add(sFirstMatch)
                        End If
                    Next
                    'Set the list box to the first entry
                    NameList.SelectedIndex = 0
                End If
            Else
                ' With no candidates, the delete option is forced and selection is blocked, so OK
                ' returns with UseChange False.
                MessageLabel.Text = "ARKSP does not recognize '" + Me.mOriginalName + "'"
                DeleteOption.Checked = True
                ChangeOption.Enabled = False
                NameList.Enabled = False
                NameList.Items.Clear()
                NameList.Items.Add("No suggestions")
                NameList.SelectionMode = SelectionMode.None
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "CheckNamesDialog_Load()", ex.Message)
        End Try
    End Sub

#End Region

End Class
