' Drives a report-wizard page where the user picks and orders report fields by moving entries
' between an available list and a selected list. On a forward move, the page fills the available
' list from AppCore.ReportCatalog or from a generated daily-log list. In edit mode, it also fills
' the selected list from the stored report settings and drops those entries from the available
' list. The add, remove and four move buttons edit both lists in place and match items by their
' text, while key, double-click and selection handlers call the same code and keep button states
' in step. HasValidData writes the chosen fields back to the shared report options as a
' CRLF-joined string and sets the DatabaseManager flags that decide whether the lists are rebuilt
' on the next forward move.
Imports Pelvera.Office.Application.Logging
Public Class FieldSelectionPage
    Dim m_blnIsBackward As Boolean = False
    Dim m_blnIsEditModeOn As Boolean = False
    Dim m_blnIsEditMode As Boolean = False
    ''' <summary>
    ''' Holds the stored field string read by LoadFields, which HasValidData compares against the
    ''' new selection. It stays Nothing until LoadFields runs, and VB string comparison treats
    ''' Nothing as an empty string.
    ''' </summary>
    Dim strItems As String
    ''' <summary>
    ''' Set once at construction; it picks which branch of WizardPage_WizardMovedForward fills the
    ''' lists.
    ''' </summary>
    Dim m_IsEditMode As Boolean
    ''' <summary>
    ''' The edit-mode flag takes effect only when the page is next entered going forward.
    ''' </summary>
    Public Sub New(Optional ByVal Editmode As Boolean = False)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        m_IsEditMode = Editmode
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' On returning to this page, selects the first entry of each non-empty list. Focus goes to the
    ''' available list, or to the selected list if nothing is left to add.
    ''' </summary>
    Private Sub WizardPage_WizardMovedBackward(ByVal sender As UiFramework.WizardPageBase) Handles MyBase.WizardMovedBackward
        If SelectedFieldsList.Items.Count > 0 Then
            SelectedFieldsList.SetSelected(0, True)
        End If
        If AvailableFieldsList.Items.Count > 0 Then
            AvailableFieldsList.SetSelected(0, True)
        End If
        If AvailableFieldsList.Items.Count > 0 Then
            AvailableFieldsList.Focus()
        Else
            SelectedFieldsList.Focus()
        End If
    End Sub
    'Disbled or enables the cursor movement buttons based on the list in the selected field listbox
    Private Sub enableordisableMoveSelectedFieldButtons(ByVal Bool As Boolean)
        MoveDownButton.Enabled = Bool
        MoveFirstButton.Enabled = Bool
        MoveLastButton.Enabled = Bool
        MoveUpButton.Enabled = Bool
    End Sub
    ''' <summary>
    ''' Add and remove start disabled; the SelectedIndexChanged handlers below enable them once the
    ''' user selects something.
    ''' </summary>
    Private Sub WizardPage_WizardMovedForward(ByVal sender As UiFramework.WizardPageBase) Handles MyBase.WizardMovedForward
        RemoveFieldButton.Enabled = False
        AddFieldButton.Enabled = False
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If m_IsEditMode = False Then

            'Collect only the Required list of fields for summary reports
            ReportNameLabel.Text = ReportWindow.DefaultOptions.Title

            ' Outside edit mode the lists are rebuilt only when HasValidData has not saved a
            ' selection or the selected list is empty, so going forward, back and forward again
            ' keeps the user's choices. Subtitle is passed as the report code and Title as the
            ' entity name.
            If (DatabaseManager.IsTaskSaved = False) Or (SelectedFieldsList.Items.Count = 0) Then

                LoadReportFields(ReportWindow.DefaultOptions.Subtitle, ReportWindow.DefaultOptions.Title)
                SelectedFieldsList.Items.Clear()
                enableordisableMoveSelectedFieldButtons(False)

            End If
        Else

            ' In edit mode the stored settings are reloaded unless HasValidData has already saved
            ' this session's selection.
            If DatabaseManager.IsTaskSaved = False Then
                ' Cleared first because LoadFields appends to the list rather than replacing it.
                SelectedFieldsList.Items.Clear()

                LoadFields()
                ReportNameLabel.Text = ReportWindow.DefaultOptions.Title

                LoadReportFields(ReportWindow.DefaultOptions.Subtitle, ReportWindow.DefaultOptions.Title)
                If SelectedFieldsList.Items.Count > 0 Then
                    enableordisableMoveSelectedFieldButtons(True)

                    For i As Integer = 0 To SelectedFieldsList.Items.Count - 1

                        ' Removes each already chosen field from the available list, matched by
                        ' text, so chosen fields are not offered again.
                        If AvailableFieldsList.Items.Contains(SelectedFieldsList.Items(i)) Then
                            For j As Integer = 0 To AvailableFieldsList.Items.Count - 1


                                ' The For bound is fixed when the loop starts while RemoveAt
                                ' shortens the list, so this check keeps j inside the current
                                ' range.
                                If AvailableFieldsList.Items.Count > j Then

                                    If SelectedFieldsList.Items(i).ToString = AvailableFieldsList.Items(j).ToString Then
                                        AvailableFieldsList.Items.RemoveAt(j)
                                    End If
                                End If


                            Next
                        End If
                    Next
                Else
                    enableordisableMoveSelectedFieldButtons(False)
                End If
            End If
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the saved report settings into the shared options, keeps the stored field string in
    ''' strItems and appends one selected-list entry per field.
    ''' </summary>
    Private Sub LoadFields()
        Dim strTemp() As String
        Dim strTemp1 As String

        ReportWindow.DefaultOptions.Version = DatabaseManager.GetCustomReportSettings2(ReportWindow.DefaultOptions.Footer, ReportWindow.DefaultOptions.Title, ReportWindow.DefaultOptions.Author, ReportWindow.DefaultOptions.Description)
        strItems = ReportWindow.DefaultOptions.Author
        ' CRLF is first turned into |, so both act as separators. For example, Name CRLF
        ' Date|Amount yields Name, Date and Amount. HasValidData writes the list back joined with
        ' CRLF, so what it saves splits back into the same entries here.
        strTemp = Split(ReportWindow.DefaultOptions.Author.Replace(vbCrLf, "|"), "|")
        For Each strTemp1 In strTemp
            SelectedFieldsList.Items.Add(strTemp1.ToString)
        Next
        strTemp = Nothing
    End Sub


    ''' <summary>
    ''' Fills the available list with the fields for a report code and entity name, and leaves the
    ''' list untouched when either string is empty. BeginUpdate and EndUpdate wrap the refill so it
    ''' repaints once, and the catch calls EndUpdate too so a failure does not leave painting
    ''' suspended.
    ''' </summary>
    Private Sub LoadReportFields(ByVal strReportCode As String, ByVal strEntityDisplayName As String)
        Try
            Dim strTemp As String
            Dim strTemp1() As String
            Dim I As Integer
            Me.Cursor = Cursors.WaitCursor
            If (strReportCode <> "") And (strEntityDisplayName <> "") Then
                AvailableFieldsList.Items.Clear()
                AvailableFieldsList.BeginUpdate()
                If AppCore.DateFieldHelper.IsDailyLogEntity(strEntityDisplayName) = True Then
                    'Daily Log - Dynamic Fields between the start date and end date
                    strTemp = AppCore.DateFieldHelper.GetDailyLogFields(strEntityDisplayName)
                    ' Daily-log entities get 31 generated names appended to their fields: Month1
                    ' (Current Month), then Month2 through Month31.
                    For I = 1 To 31
                        If I = 1 Then
                            'BugID:10313
                            'Reason: Daily log changes
                            strTemp = strTemp & "|Month" & I & " (Current Month)"
                        Else
                            strTemp = strTemp & "|Month" & I
                        End If
                    Next
                Else
                    strTemp = AppCore.ReportCatalog.GetReportFields(strReportCode, strEntityDisplayName, True)
                End If
                ' Entries are |-separated. Blank or whitespace-only pieces are skipped, though
                ' kept entries are added untrimmed. For example, if the daily-log fields come back
                ' empty, the string starts with |, and its leading empty piece is dropped.
                If strTemp <> "" Then
                    strTemp1 = Split(strTemp, "|")
                    If Not strTemp1 Is Nothing Then
                        For I = 0 To UBound(strTemp1)
                            If Trim(strTemp1(I)) <> "" Then
                                AvailableFieldsList.Items.Add(strTemp1(I))

                            End If
                        Next
                    End If
                End If
                AvailableFieldsList.EndUpdate()
            End If
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CRFieldSelectionPage", "LoadReportFields()", ex.Message)
            AvailableFieldsList.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Moves every selected field to the top in its original relative order. k counts the fields
    ''' already placed, and no more moves happen once k reaches the selection count.
    ''' </summary>
    Private Sub cmdMoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirstButton.Click
        Dim k As Integer = 0
        Try
            If SelectedFieldsList.SelectedItems.Count > 0 Then
                If SelectedFieldsList.GetSelected(0) Then k = 1
                For i As Integer = 1 To SelectedFieldsList.Items.Count - 1
                    If k < SelectedFieldsList.SelectedItems.Count Then
                        If SelectedFieldsList.GetSelected(i) = True Then
                            ' Inserting at k, after the fields already moved, shifts the original
                            ' to i + 1, which is removed after the text check. For example, A,B,C
                            ' with C selected becomes C,A,B,C, then C,A,B. The loop starts at 1
                            ' because the item at 0 is already first, and counts it in k.
                            SelectedFieldsList.Items.Insert(k, SelectedFieldsList.Items(i))
                            SelectedFieldsList.SetSelected(k, True)
                            ' Insert plus remove leaves the item count unchanged, so the fixed
                            ' loop bound stays valid.
                            If SelectedFieldsList.Items(i + 1).ToString = SelectedFieldsList.Items(k).ToString Then
                                SelectedFieldsList.Items.RemoveAt(i + 1)
                                k = (k + 1)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRFieldSelectionPage", "cmdMoveFirst_Click()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of cmdMoveFirst_Click. It walks backward so selected fields end up at the bottom in
    ''' their original order, and k counts the fields already placed there.
    ''' </summary>
    Private Sub cmdMoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLastButton.Click
        Dim k As Integer = 0
        Try
            If SelectedFieldsList.SelectedItems.Count > 0 Then
                If SelectedFieldsList.GetSelected(SelectedFieldsList.Items.Count - 1) Then k = 1
                For i As Integer = (SelectedFieldsList.Items.Count - 2) To 0 Step -1
                    If k < SelectedFieldsList.SelectedItems.Count Then
                        If SelectedFieldsList.GetSelected(i) = True Then
                            ' The copy goes in before the k fields already moved and the original
                            ' at i is removed. For example, A,B,C with A selected becomes A,B,C,A,
                            ' then B,C,A. The loop starts at Count - 2 because the last item is
                            ' already last, and counts it in k.
                            SelectedFieldsList.Items.Insert(SelectedFieldsList.Items.Count - k, SelectedFieldsList.Items(i))
                            ' Count - 1 - k is the copy's index after the insert. The original
                            ' stays at i because the copy lands after it.
                            SelectedFieldsList.SetSelected(SelectedFieldsList.Items.Count - 1 - k, True)
                            If SelectedFieldsList.Items(i).ToString = SelectedFieldsList.Items(SelectedFieldsList.Items.Count - 1 - k).ToString Then
                                SelectedFieldsList.Items.RemoveAt(i)
                                k = (k + 1)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRFieldSelectionPage", "cmdMoveLast_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves each selected field up one place. A field moves only if the one above is not selected,
    ''' so a selected block at the top stays put and adjacent selected fields keep their order. For
    ''' example, A,B,C with B and C selected becomes B,A,C and then B,C,A. Walking forward means a
    ''' moved field lands on an index already visited.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click
        Dim k As Integer = 0
        Dim intTotalItemsSelected As Integer

        Try
            If SelectedFieldsList.SelectedItems.Count > 0 Then
                ' Captured once, since each insert briefly adds a selected copy before the
                ' original is removed.
                intTotalItemsSelected = SelectedFieldsList.SelectedItems.Count
                For i As Integer = 1 To SelectedFieldsList.Items.Count - 1
                    If k < intTotalItemsSelected Then

                        If SelectedFieldsList.GetSelected(i) = True AndAlso SelectedFieldsList.GetSelected(i - 1) = False Then
                            SelectedFieldsList.Items.Insert(i - 1, SelectedFieldsList.Items(i))
                            SelectedFieldsList.SetSelected(i - 1, True)
                            ' After the insert the original has shifted to i + 1, and it is
                            ' removed only if its text matches the copy.
                            If SelectedFieldsList.Items(i - 1).ToString = SelectedFieldsList.Items(i + 1).ToString Then
                                SelectedFieldsList.Items.RemoveAt(i + 1)
                                k = (k + 1)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRFieldSelectionPage", "cmdMoveUp_Click()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves each selected field down one place, walking from the second-to-last item back to the
    ''' first so a field just moved to i + 1 is not visited again. The last item never moves, and a
    ''' field moves only when the one below is not selected. For example, A,B,C with A selected: the
    ''' copy goes in at 2, giving A,B,A,C, and removing the original at 0 leaves B,A,C.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click
        Dim k As Integer = 0
        Dim intTempCount As Integer
        Try
            If SelectedFieldsList.SelectedItems.Count > 0 Then
                intTempCount = SelectedFieldsList.SelectedItems.Count
                For i As Integer = SelectedFieldsList.Items.Count - 2 To 0 Step -1
                    If k < intTempCount Then

                        If SelectedFieldsList.GetSelected(i) = True AndAlso SelectedFieldsList.GetSelected(i + 1) = False Then
                            SelectedFieldsList.Items.Insert(i + 2, SelectedFieldsList.Items(i))
                            SelectedFieldsList.SetSelected(i + 2, True)
                            If SelectedFieldsList.Items(i).ToString = SelectedFieldsList.Items(i + 2).ToString Then
                                SelectedFieldsList.Items.RemoveAt(i)
                                k = (k + 1)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRFieldSelectionPage", "cmdMoveDown_Click()", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Joins the selected fields with CRLF into the shared Author option and marks the task saved.
    ''' With no fields it warns the user, clears the saved flag and returns False.
    ''' WizardPage_WizardMovedForward reads that flag to decide whether to rebuild the lists.
    ''' </summary>
    Public Overrides Function HasValidData() As Boolean
        Dim blnRetVal As Boolean = False
        Dim strSelItemsList As String = ""
        Dim intCnt As Integer
        Try
            'If list is not invaild are selected then onward validations shouldn't be executed 
            If SelectedFieldsList.Items.Count > 0 Then
                'Merge all values in the list
                For intCnt = 0 To SelectedFieldsList.Items.Count - 1
                    If strSelItemsList <> "" Then
                        strSelItemsList = strSelItemsList & vbCrLf & SelectedFieldsList.Items(intCnt).ToString
                    Else
                        strSelItemsList = SelectedFieldsList.Items(intCnt).ToString
                    End If
                Next
            End If
            If strSelItemsList <> "" Then

                ReportWindow.DefaultOptions.Author = strSelItemsList
                DatabaseManager.IsTaskSaved = True
                blnRetVal = True
            Else
                MsgBox("Select atleast one field.", vbExclamation, DatabaseManager.ApplicationTitle)
                DatabaseManager.IsTaskSaved = False
                blnRetVal = False
            End If
            ' IsExportLoaded is set when the joined text differs from what LoadFields read.
            ' Outside edit mode strItems is still Nothing and compares equal to an empty string,
            ' so any non-empty selection counts as changed.
            If strItems <> strSelItemsList Then
                DatabaseManager.IsExportLoaded = True
            Else
                DatabaseManager.IsExportLoaded = False
            End If
        Catch ex As Exception

            ' An exception is only logged, and the method returns blnRetVal as it stood, which is
            ' False unless it was set before the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRFieldSelectionPage", "DoesPageContainValidData()", ex.Message)
        End Try
        Return blnRetVal
    End Function

    Public Overrides Sub ResetState()
        MyBase.ResetState()
    End Sub

    ''' <summary>
    ''' Moves the selected available fields, in list order, to the end of the selected list. It then
    ''' selects the last field added and the available entry nearest the last removal.
    ''' </summary>
    Private Sub cmdAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFieldButton.Click
        Dim I As Integer
        Dim idx As Integer = 0
        Dim blnDecrement As Boolean
        Dim intTotalCount As Integer
        Dim intLastLocation As Integer
        blnDecrement = False
        Try
            If AvailableFieldsList.SelectedItems.Count > 0 Then
                intTotalCount = AvailableFieldsList.SelectedItems.Count
                For I = 0 To AvailableFieldsList.Items.Count - 1
                    If blnDecrement = True Then
                        I = 0
                    End If
                    SelectedFieldsList.ClearSelected()
                    If idx < intTotalCount Then
                        If AvailableFieldsList.SelectedItems.Count > 0 And AvailableFieldsList.Items.Count > I Then
                            If AvailableFieldsList.GetSelected(I) = True Then
                                SelectedFieldsList.Items.Add(AvailableFieldsList.Items(I))
                                AvailableFieldsList.Items.RemoveAt(I)
                                intLastLocation = I
                                idx = idx + 1
                                If I > 0 Then
                                    I = I - 1
                                    blnDecrement = False
                                Else
                                    blnDecrement = True
                                End If
                            Else
                                blnDecrement = False
                            End If
                        End If
                    Else
                        blnDecrement = False
                    End If
                Next
                SelectedFieldsList.SetSelected(SelectedFieldsList.Items.Count - 1, True)

                ' For example, with A,B,C,D and B and D selected, B leaves at 1 and then D leaves
                ' at 2 from A,C,D, leaving A,C. Index 2 is past the end, so index 1 (C) is
                ' selected.
                If intLastLocation >= AvailableFieldsList.Items.Count Then
                    If AvailableFieldsList.Items.Count > 0 Then
                        AvailableFieldsList.SetSelected(intLastLocation - 1, True)
                    End If
                Else
                    If AvailableFieldsList.Items.Count > 0 Then
                        AvailableFieldsList.SetSelected(intLastLocation, True)
                    End If
                End If
                If SelectedFieldsList.Items.Count > 0 Then
                    enableordisableMoveSelectedFieldButtons(True)
                End If

                ' The button stays enabled only if an available entry was reselected above, which
                ' happens whenever items remain.
                If AvailableFieldsList.SelectedItems.Count > 0 Then
                    AddFieldButton.Enabled = True

                Else
                    AddFieldButton.Enabled = False
                End If

            Else
                AddFieldButton.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRFieldSelectionPage", "cmdAddField_Click()", ex.Message)
        End Try
    End Sub


    Private Sub cmdRemoveField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFieldButton.Click
        Dim I As Integer
        Dim idx As Integer = 0
        Dim intLastLocation As Integer
        Dim intTotalSelectedItems As Integer
        Dim blnDecrement As Boolean = False
        Try
            If SelectedFieldsList.SelectedItems.Count > 0 Then
                intTotalSelectedItems = SelectedFieldsList.SelectedItems.Count
                For I = 0 To SelectedFieldsList.Items.Count - 1
                    If blnDecrement = True Then
                        I = 0
                    End If
                    AvailableFieldsList.ClearSelected()
                    If idx < intTotalSelectedItems Then
                        If SelectedFieldsList.SelectedItems.Count > 0 Then
                            If SelectedFieldsList.GetSelected(I) = True Then
                                AvailableFieldsList.Items.Add(SelectedFieldsList.Items(I))
                                SelectedFieldsList.Items.RemoveAt(I)
                                intLastLocation = I
                                idx = idx + 1
                                If I > 0 Then
                                    I = I - 1
                                    blnDecrement = False
                                Else
                                    blnDecrement = True
                                End If
                            Else
                                blnDecrement = False
                            End If
                        End If
                    Else
                        blnDecrement = False
                    End If

                Next
                AvailableFieldsList.SetSelected(AvailableFieldsList.Items.Count - 1, True)

                ' Reselects the entry at the last removal point, or the one before it when that
                ' point is now past the end.
                If intLastLocation >= SelectedFieldsList.Items.Count Then
                    If SelectedFieldsList.Items.Count > 0 Then
                        SelectedFieldsList.SetSelected(intLastLocation - 1, True)
                    End If
                Else
                    If SelectedFieldsList.Items.Count > 0 Then
                        SelectedFieldsList.SetSelected(intLastLocation, True)
                    End If
                End If
                ' The move buttons are disabled once no fields remain to reorder.
                If SelectedFieldsList.Items.Count > 0 Then
                    enableordisableMoveSelectedFieldButtons(True)
                Else
                    enableordisableMoveSelectedFieldButtons(False)
                End If
                If SelectedFieldsList.SelectedItems.Count > 0 Then
                    RemoveFieldButton.Enabled = True
                Else
                    RemoveFieldButton.Enabled = False
                End If
            Else
                RemoveFieldButton.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRFieldSelectionPage", "cmdRemoveField_Click()", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' KeyData includes modifier keys, so only a plain Enter adds. cmdAddField_Click itself
    ''' disables the button when nothing is selected.
    ''' </summary>
    Private Sub lstFields_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AvailableFieldsList.KeyDown
        If e.KeyData = Keys.Enter Then
            cmdAddField_Click(Me, Nothing)
        End If
    End Sub


    Private Sub lstFields_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AvailableFieldsList.MouseDoubleClick
        If AvailableFieldsList.SelectedItems.Count > 0 Then
            cmdAddField_Click(Me, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' A plain Enter in the selected list removes the selected fields.
    ''' </summary>
    Private Sub lstSelectedFields_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SelectedFieldsList.KeyDown
        If e.KeyData = Keys.Enter Then
            cmdRemoveField_Click(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' This handler and the next also run when the add and remove code calls SetSelected. Each
    ''' button stays enabled only while its list has a selection.
    ''' </summary>
    Private Sub lstFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AvailableFieldsList.SelectedIndexChanged
        If AvailableFieldsList.SelectedItems.Count > 0 Then
            AddFieldButton.Enabled = True
        Else
            AddFieldButton.Enabled = False
        End If
    End Sub
    Private Sub lstselectedFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedFieldsList.SelectedIndexChanged

        If SelectedFieldsList.SelectedItems.Count > 0 Then
            RemoveFieldButton.Enabled = True
        Else
            RemoveFieldButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A double-click removes the selected fields only when something is selected.
    ''' </summary>
    Private Sub lstSelectedFields_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SelectedFieldsList.MouseDoubleClick
        If SelectedFieldsList.SelectedItems.Count > 0 Then
            cmdRemoveField_Click(Me, Nothing)
        End If

    End Sub
End Class
