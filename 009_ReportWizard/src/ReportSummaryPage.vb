' Wizard page that shows a read-only summary of the report being built and collects its name and
' description, keeping both in ReportWindow.DefaultOptions. The constructor registers OnPageShow
' to run when the page appears and SavePageValues to run when it is left. OnPageShow rebuilds the
' summary grid from the stored source, fields and criteria, and in edit mode it loads the stored
' name and description. ValidatePage requires a non-blank name and description and, for a new
' report, a name that is not already in the database and has no forbidden characters. The key
' handler blocks most of those characters while typing, and the LostFocus handlers copy each box
' into DefaultOptions as soon as it loses focus.
Imports Pelvera.Office.Application.Logging

Public Class ReportSummaryPage
    Inherits UiFramework.WizardPageBase

    ''' <summary>
    ''' Source name written to the error log when building the grid fails; it is set once in the
    ''' constructor.
    ''' </summary>
    Private PageName As String
    ''' <summary>
    ''' Set from the constructor's optional argument; when True the name box is read-only and
    ''' ValidatePage skips the duplicate and character checks on the name.
    ''' </summary>
    Private bEditMode As Boolean
    ''' <summary>
    ''' Stays Nothing until the page is first shown in edit mode; ValidatePage compares the current
    ''' description with it to tell whether the user changed it.
    ''' </summary>
    Private strOriginalDescription As String

    Private Sub OnPageShow(ByVal page As UiFramework.WizardPageBase)
        ' The grid is rebuilt on every show, so it reflects whatever DefaultOptions holds now,
        ' which may have changed since the last visit.
        ClearGrid()
        If (bEditMode = False) Then
            TemplateNameTextBox.Focus()
        Else
            ' The name box stays enabled but read-only, so the existing name can be seen and
            ' selected but not changed.
            TemplateNameTextBox.Enabled = True
            TemplateNameTextBox.ReadOnly = True
            TemplateNameTextBox.Text = ReportWindow.DefaultOptions.DefaultCRTitle
            DescriptionTextBox.Text = ReportWindow.DefaultOptions.DefaultCRDescription
            ' Taken on the first show only; leaving the page stores the box text in
            ' DefaultCRDescription, so a later show would hide the change.
            If strOriginalDescription Is Nothing Then strOriginalDescription = Trim(DescriptionTextBox.Text)
            DescriptionTextBox.Focus()
        End If
    End Sub
    Private Sub ClearGrid()
        Try
            ' Rows and columns are both cleared so a repeated show starts from an empty grid
            ' instead of adding another six rows.
            SettingsGrid.Rows.Clear()
            SettingsGrid.Columns.Clear()
            SettingsGrid.Columns.Add("Report Name", "Report Name")
            ' Each section takes two rows, a bold silver header and then its value, giving six
            ' rows in all; each new row is addressed as RowCount - 1.
            SettingsGrid.RowCount += 1
            SettingsGrid(0, SettingsGrid.RowCount - 1).Value = "Source Report Name"
            SettingsGrid(0, SettingsGrid.RowCount - 1).Style.Font = New Font(SettingsGrid.Font, FontStyle.Bold)
            SettingsGrid(0, SettingsGrid.RowCount - 1).Style.Font = New Font(SettingsGrid.Font, FontStyle.Bold)
            SettingsGrid(0, SettingsGrid.RowCount - 1).Style.BackColor = Color.Silver

            SettingsGrid.RowCount += 1
            SettingsGrid(0, SettingsGrid.RowCount - 1).Value = ReportWindow.DefaultOptions.DefaultCRSource
            SettingsGrid.RowCount += 1
            SettingsGrid(0, SettingsGrid.RowCount - 1).Value = "Selected Fields"
            SettingsGrid(0, SettingsGrid.RowCount - 1).Style.Font = New Font(SettingsGrid.Font, FontStyle.Bold)
            SettingsGrid(0, SettingsGrid.RowCount - 1).Style.BackColor = Color.Silver
            SettingsGrid.RowCount += 1
            ' The field and criteria values wrap, and AutoResizeRows below then makes those rows
            ' tall enough for the wrapped text.
            SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Style.WrapMode = DataGridViewTriState.True
            SettingsGrid(0, SettingsGrid.RowCount - 1).Value = ReportWindow.DefaultOptions.DefaultCRFields
            SettingsGrid.RowCount += 1
            SettingsGrid(0, SettingsGrid.RowCount - 1).Value = "Criteria"
            SettingsGrid(0, SettingsGrid.RowCount - 1).Style.Font = New Font(SettingsGrid.Font, FontStyle.Bold)
            SettingsGrid(0, SettingsGrid.RowCount - 1).Style.BackColor = Color.Silver
            SettingsGrid.RowCount += 1
            SettingsGrid.Item(0, SettingsGrid.RowCount - 1).Style.WrapMode = DataGridViewTriState.True
            SettingsGrid(0, SettingsGrid.RowCount - 1).Value = ReportWindow.DefaultOptions.DefaultCRCriteria
            SettingsGrid.AutoResizeRows()
            SettingsGrid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            SettingsGrid.Columns(0).Resizable = DataGridViewTriState.True
            SettingsGrid.ClearSelection()
        Catch excp As Exception
            ' A failure while building the grid is logged and not rethrown, so the page still
            ' shows with whatever rows were already added.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(PageName, "FillDetails()", excp.Message)
        End Try
    End Sub

    Public Overrides Function ValidatePage() As Boolean
        ' Both boxes are trimmed before the check, so a name or description made only of spaces
        ' counts as blank and is rejected.
        If (Trim(TemplateNameTextBox.Text) <> "") Then
            If (Trim(DescriptionTextBox.Text) <> "") Then
                ' The description is stored before the name checks, so it stays in DefaultOptions
                ' even when validation then fails on the name.
                ReportWindow.DefaultOptions.DefaultCRDescription = Trim(DescriptionTextBox.Text)
                If (bEditMode = False) Then
                    ' The database lookup runs before the character check; for example, "Q3/Sales"
                    ' that is not yet in the database passes the lookup and is then rejected by
                    ' CheckReportName because of the slash.
                    If (DatabaseManager.IsTemplateAlreadyExists2(Trim(TemplateNameTextBox.Text)) = False) Then
                        If (CheckReportName(Trim(TemplateNameTextBox.Text))) Then
                            ReportWindow.DefaultOptions.DefaultCRTitle = Trim(TemplateNameTextBox.Text)
                            Return True
                        Else
                            ValidatePage = False
                            MsgBox("Enter a valid custom report name.", MsgBoxStyle.Information, DatabaseManager.ApplicationTitle)
                            TemplateNameTextBox.Select()
                            TemplateNameTextBox.Focus()
                        End If
                    Else
                        ValidatePage = False
                        MsgBox("Specified report '" & Trim(TemplateNameTextBox.Text) & "' already exists. Specify a different name.", MsgBoxStyle.Information, DatabaseManager.ApplicationTitle)
                        TemplateNameTextBox.Select()
                        TemplateNameTextBox.Focus()
                    End If
                Else
                    ' In edit mode the name cannot change, so only the description is compared; a
                    ' changed description sets DatabaseManager.IsExportLoaded before the page is
                    ' accepted.
                    If (strOriginalDescription <> Trim(DescriptionTextBox.Text)) Then
                        DatabaseManager.IsExportLoaded = True
                    End If
                    Return True
                End If
            Else
                MsgBox("Enter a valid custom report description.", MsgBoxStyle.Information, DatabaseManager.ApplicationTitle)
                DescriptionTextBox.Focus()
                Return False
            End If
        Else
            MsgBox("Enter a valid custom report name.", MsgBoxStyle.Information, DatabaseManager.ApplicationTitle)
            TemplateNameTextBox.Focus()
            Return False
        End If
    End Function
    Private Sub SavePageValues(ByVal page As UiFramework.WizardPageBase)
        ' Leaving the page writes both boxes back, so in edit mode only strOriginalDescription
        ' keeps the description as it was first shown.
        ReportWindow.DefaultOptions.DefaultCRTitle = Trim(TemplateNameTextBox.Text)
        ReportWindow.DefaultOptions.DefaultCRDescription = Trim(DescriptionTextBox.Text)
    End Sub

    Private Sub TemplateNameTextBox_KeyDown(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.KeyEventArgs) Handles TemplateNameTextBox.KeyDown
        ' These keys are blocked with any modifier: the question, pipe and quote keys in both
        ' their plain and shifted forms, plus the keypad asterisk.
        If e.KeyValue = Keys.OemQuestion Or e.KeyValue = Keys.OemPipe Or e.KeyValue = Keys.Multiply Or e.KeyValue = Keys.OemQuotes Then
            e.SuppressKeyPress = True
        End If

        ' These checks block only the Shift combinations, which give * : < > on a US layout,
        ' and they need Shift alone as the modifier.
        If e.Modifiers = Keys.Shift And e.KeyValue = Keys.D8 Then
            e.SuppressKeyPress = True
        End If
        If e.Modifiers = Keys.Shift And e.KeyValue = Keys.Oem1 Then
            e.SuppressKeyPress = True
        End If
        If e.Modifiers = Keys.Shift And e.KeyValue = Keys.OemComma Then
            e.SuppressKeyPress = True
        End If
        If e.Modifiers = Keys.Shift And e.KeyValue = Keys.OemPeriod Then
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Function CheckReportName(ByVal strName As String) As Boolean
        ' Returns False if the name contains / \ | ? < > : " * or an apostrophe; for example,
        ' "Sales: Q3" fails on the colon. This also catches text that reached the box without
        ' going through the key filter, such as pasted text. An empty name returns True, but
        ' ValidatePage rejects blank names before calling this.
        If (strName.Contains("/") Or strName.Contains("\") Or strName.Contains("|") Or _
            strName.Contains("?") Or strName.Contains("<") Or strName.Contains(">") Or strName.Contains(":") Or strName.Contains("""") Or strName.Contains("*") Or strName.Contains("'")) = True Then
            Return False
        End If
        Return True
    End Function

    Private Sub TemplateNameTextBox_KeyPress(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TemplateNameTextBox.KeyPress
    End Sub

    Private Sub TemplateNameTextBox_LostFocus(ByVal sender As Object, _
           ByVal e As System.EventArgs) Handles TemplateNameTextBox.LostFocus
        ' The name is copied on every loss of focus, so DefaultCRTitle can hold a name that
        ' ValidatePage has not yet accepted.
        ReportWindow.DefaultOptions.DefaultCRTitle = Trim(TemplateNameTextBox.Text)
    End Sub

    Private Sub DescriptionTextBox_LostFocus(ByVal sender As Object, _
           ByVal e As System.EventArgs) Handles DescriptionTextBox.LostFocus
        ReportWindow.DefaultOptions.DefaultCRDescription = Trim(DescriptionTextBox.Text)
    End Sub

    Public Sub New(Optional ByVal bIncludeUser As Boolean = False)
        MyBase.SetPageShowHandler(New UiFramework.PageEventHandler(AddressOf OnPageShow))
        MyBase.SetPageLeaveHandler(New UiFramework.PageEventHandler(AddressOf SavePageValues))
        PageName = "CRReportSummaryPage"
        InitializeComponent()
        ' Passing True opens the page in edit mode for an existing report.
        bEditMode = bIncludeUser
    End Sub

    Private Sub ReportDescriptionLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportDescriptionLabel.Click

    End Sub
End Class
