' Lets the user resolve an entered name against a semicolon-separated list of matches. On load it
' fills NameList with one entry per match. If no matches were passed, it forces the delete option
' and disables the list. On OK with the change option, each chosen entry is split at "[" into a
' name and an address, and the pair is added to AppCommon.SettingsCache when the name is not
' cached yet. The names go to _selectedName, while _changeSelected and DialogResult tell the
' caller which option was taken.
Namespace AdminReport
Public Class CheckNamesDialog

    ''' <summary>
    ''' Returned to the caller as a single name, or as several names joined with ";".
    ''' </summary>
    Public _selectedName As String = ""
    Public _resolvedAddress As String = ""
    Public _suggestions As Collections.ArrayList

    ''' <summary>
    ''' True when OK was pressed with the change option, and false with the delete option.
    ''' </summary>
    Public _changeSelected As Boolean = False

    Private str_EnteredName As String
    ''' <summary>
    ''' The match list passed in; null or empty means there are no suggestions.
    ''' </summary>
    Private FoundNames As String
    Private bool_close As Boolean = False

    ''' <summary>
    ''' p_Names fills the list at Load, while p_EntredName only appears in the label messages.
    ''' </summary>
    Public Sub New(ByVal p_Names As String, ByVal p_EntredName As String)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        Me.FoundNames = p_Names
        Me.str_EnteredName = p_EntredName


        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        Dim str_NameList As String = ""
        Try

            If ChangeOption.Checked = True Then

                _changeSelected = True


                If NameList.SelectedItems.Count > 0 Then

                    If NameList.SelectedItems.Count = 1 Then
                        ' The text before the first "[", trimmed, becomes the name; an item
                        ' without "[" makes Substring throw, and the Catch below logs it.
                        Me._selectedName = CType(NameList.SelectedItem.ToString().Substring(0, NameList.SelectedItem.ToString().IndexOf("[")), String).Trim

                        ' A name already in the cache keeps its first address and is not added
                        ' again.
                        If Not AppCommon.SettingsCache.ContainsKey(Me._selectedName) Then

                            Me._resolvedAddress = ""
                            ' Example: "Ann Lee [A1]" gives the name "Ann Lee" and, once the last
                            ' character is dropped, the address "A1".
                            Me._resolvedAddress = NameList.SelectedItem.ToString().Substring(NameList.SelectedItem.ToString().IndexOf("[") + 1)

                            If Me._resolvedAddress.Contains("]") Then
                                Me._resolvedAddress = Me._resolvedAddress.Remove(Me._resolvedAddress.Length - 1)
                            End If

                            AppCommon.SettingsCache.Add(Me._selectedName, Me._resolvedAddress)

                        End If
                    Else

                        ' Each selected item is cached as in the single case, and its name is
                        ' appended with a ";" separator.
                        For Each item As Object In NameList.SelectedItems
                            Dim str_Name As String = ""

                            str_Name = CType(item.ToString().Substring(0, item.ToString().IndexOf("[")), String).Trim

                            If Not AppCommon.SettingsCache.ContainsKey(str_Name) Then

                                Me._resolvedAddress = ""
                                Me._resolvedAddress = item.ToString().Substring(item.ToString().IndexOf("[") + 1)

                                If Me._resolvedAddress.Contains("]") Then
                                    Me._resolvedAddress = Me._resolvedAddress.Remove(Me._resolvedAddress.Length - 1)
                                End If

                                AppCommon.SettingsCache.Add(str_Name, Me._resolvedAddress)

                            End If


                            str_NameList = str_NameList + CType(item.ToString().Substring(0, item.ToString().IndexOf("[")), String).Trim + ";"

                        Next
                        ' Drops the trailing ";", so selections "A" and "B" give "A;B".
                        If str_NameList.EndsWith(";") Then
                            _selectedName = str_NameList.Remove(str_NameList.Length - 1)
                        End If
                    End If
                Else

                    MessageBox.Show("You must select a name if you want to choose from the list below.",
                           AppCommon.ProductInfo.ProductTitle,
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
                    ' Returns without setting DialogResult, so the dialog stays open for a choice.
                    Exit Sub

                End If
            ElseIf DeleteOption.Checked = True Then
                _changeSelected = False
            End If

            ' Reached for the delete option, or for the change option after a valid selection;
            ' with neither checked, _changeSelected keeps its value.
            Me.DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' The error is logged and swallowed, so the dialog stays open with no result set.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "cmdOK_Click()", ex.Message)

        End Try

    End Sub

    Private Sub CheckNamesDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim str_Item As String = ""
        Try
            MessageLabel.Text = ""

            ' A non-empty value without ";" falls through both branches, leaving the list empty.
            If Not String.IsNullOrEmpty(Me.FoundNames) Then

                If (Me.FoundNames.Contains(";")) Then

                    ' Any string containing ";" splits into at least two parts, so this message
                    ' shows whenever this branch runs, even for "A;".
                    If Me.FoundNames.Split(";"c).Length > 1 Then
                        MessageLabel.Text = "More than one matches found for name '" + Me.str_EnteredName + "'"
                    End If
                    For Each str_Item In Me.FoundNames.Split(";"c)
                        ' Empty pieces from leading, trailing or doubled ";" are skipped.
                        If Not String.IsNullOrEmpty(str_Item) Then
                            Me.NameList.Items.Add(str_Item)
                        End If
                    Next
                    ' Preselects the first entry so that OK works without a click.
                    Me.NameList.SelectedIndex = 0
                    Exit Sub
                End If

            Else
                ' With no matches only deletion remains, and the list shows one unselectable
                ' placeholder.
                MessageLabel.Text = "ARKSP does not recognize '" + Me.str_EnteredName + "'"
                Me.DeleteOption.Checked = True
                Me.ChangeOption.Enabled = False
                Me.NameList.Enabled = False
                Me.NameList.Items.Clear()
                Me.NameList.Items.Add("No suggestions")
                Me.NameList.SelectionMode = SelectionMode.None
            End If

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", "CheckNamesDialog_Load()", ex.Message)
        End Try
    End Sub

End Class
End Namespace
