' Drives a wizard that creates or edits a custom report definition and saves it as a row in an XML
' settings file. The constructor takes the edit flag, and Load builds a page host with that flag,
' so the flag must be set before the form loads. The page host raises events that enable or
' disable the navigation buttons. The wizard's values live in the shared
' AppGlobals.Tasks.oWizardDataASP object, not in the form. Finish checks the active page, may ask
' the user to confirm, and then calls UpdateTemplateData, which removes the old row in edit mode
' and appends the new one.
Imports Pelvera.Office.Application.Logging
Imports WizardFramework

Public Class CustomReportWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only in the constructor. It decides whether Load clears the shared wizard data, whether
    ''' Finish starts enabled, and whether UpdateTemplateData deletes an existing row first.
    ''' </summary>
    Private isEditMode As Boolean
    Private dtGrid As DataGridView
    ''' <summary>
    ''' Passed as the source name when UpdateTemplateData writes an error to the log.
    ''' </summary>
    Private Const ModuleName As String = "CRCustomReport"
#Region "Main Form"
    ''' <summary>
    ''' WithEvents lets its PageActivated and PageMoved events reach the two navigation handlers at
    ''' the end of the class.
    ''' </summary>
    Private WithEvents currentPage As AppGlobals.WizardPageHost
#End Region
#Region "form events/methods"
    ''' <summary>
    ''' A close with Cancel is stopped only when all three hold: the active page is not the
    ''' selection page, IsUpdateConfirmed is True, and the user answers No. A close with any other
    ''' result passes through without a prompt.
    ''' </summary>
    Private Sub CustomReportsWizard_FormClosing(ByVal sender As System.Object, ByVal ea As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            If CType(CType(currentPage, IWizardPage).ActivePage, Control).Name <> "CRReportSelectionPage" Then
                If AppGlobals.AppInfo.IsUpdateConfirmed = True Then
                    If MsgBox("Do you want to cancel from Custom Reports wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "ARKSP") = MsgBoxResult.Yes Then
                        ea.Cancel = False
                    Else
                        ea.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub
#End Region


    Private Sub CustomReportsWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A new report clears the shared fields so values from an earlier wizard run do not carry
        ' over. Edit mode keeps them because they hold the report being edited.
        If isEditMode = False Then
            'Reinitialise the wizard data.
            AppGlobals.Tasks.oWizardDataASP.ReportName = ""
            AppGlobals.Tasks.oWizardDataASP.CustomReportName = ""
            AppGlobals.Tasks.oWizardDataASP.Template = ""
            AppGlobals.Tasks.oWizardDataASP.Description = ""
            AppGlobals.Tasks.oWizardDataASP.SelectedFields = ""
            AppGlobals.Tasks.oWizardDataASP.Criteria = ""
        End If

        ' The host is created and parented before SetActivated, so its PageActivated event already
        ' reaches UpdateNavigationForPage.
        currentPage = New AppGlobals.WizardPageHost(isEditMode)
        currentPage.Parent = MainPanel

        CType(currentPage, IWizardPage).SetActivated()

    End Sub

    Public Sub New(Optional ByVal blnEdit As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        isEditMode = blnEdit
        If isEditMode = True Then
            ' CustomReportName must already be filled in before the form is constructed in edit
            ' mode, or the title has no name.
            Me.Text = "Custom Reports Wizard - " & AppGlobals.Tasks.oWizardDataASP.CustomReportName
            ' In edit mode Finish is enabled from the start, and UpdateNavigationForPage never
            ' changes it later.
            FinishButton.Enabled = True
        Else
            Me.Text = "Custom Reports Wizard"
        End If
        AppGlobals.AppInfo.IsWizardDataChanged = False
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinishButton.Click
        Dim bIsAdvance As Boolean
        Dim bIsFinish As Boolean = False

        bIsAdvance = False

        If isEditMode = True Then
            ' Off the summary page in edit mode, a True result from GetSummary always sets
            ' bIsAdvance. bIsFinish is set only if Next is enabled, IsUpdateConfirmed is True and
            ' the user answers Yes. If the user answers No, the dialog closes with OK without
            ' saving.
            If CType(CType(currentPage, IWizardPage).ActivePage, Control).Name <> "CRReportSummaryPage" Then
                If CType(currentPage, IWizardPage).ActivePage.GetSummary() Then
                    If NextButton.Enabled = True And AppGlobals.AppInfo.IsUpdateConfirmed = True Then
                        If MsgBox("Do you want to save the report data?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, AppGlobals.AppInfo.Msg_Com) = MsgBoxResult.Yes Then
                            'update the template data.
                            bIsFinish = True
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                        End If
                        bIsAdvance = True
                    Else
                        bIsAdvance = True
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                    End If
                End If

            Else
                ' On the summary page, or for any new report, a True result from GetSummary means
                ' save. A False result leaves both flags False and nothing changes.
                If CType(currentPage, IWizardPage).ActivePage.GetSummary() Then
                    bIsFinish = True
                    bIsAdvance = True
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Else
                    bIsAdvance = False
                End If
            End If
        Else
            If CType(currentPage, IWizardPage).ActivePage.GetSummary() Then
                bIsFinish = True
                bIsAdvance = True
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                bIsAdvance = False
            End If
        End If

        If bIsFinish = True Then
            ' If the save fails, setting the result to None keeps the modal dialog open so the
            ' user can correct the name.
            If UpdateTemplateData() Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If
        ElseIf bIsAdvance = True Then
            ' This path closes without saving and clears both update flags, so the next wizard run
            ' starts without a pending confirmation.
            AppGlobals.AppInfo.IsUpdateConfirmed = False
            AppGlobals.AppInfo.IsUpdateAllowed = False
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        End If

    End Sub

    'Update the existing report data
    Private Function UpdateTemplateData() As Boolean
        ' Returns True only after the new row has been written to the file. A blank name, a
        ' duplicate name or an exception returns False after showing a message or logging the
        ' error.
        Dim blnUpdTemplate As Boolean = False
        Dim objDataSet As DataSet = New DataSet
        Dim dtCusRptSettings As DataTable = New DataTable("CustomReportSettings")
        Dim drNew As DataRow
        Dim drDel() As DataRow
        Dim drSel As DataRow
        Try
            ' Trim means a name made only of spaces counts as missing.
            If Trim(AppGlobals.Tasks.oWizardDataASP.CustomReportName) <> "" Then
                If isEditMode Then 'Delete the existing row from the xml
                    'Check the file is available
                    If AppGlobals.AppInfo.NameAlreadyExists(AppGlobals.Tasks.oWizardDataASP.CustomReportName) Then
                        If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml") Then
                            ' The default columns are added before ReadXml, so the loaded rows fit
                            ' the expected schema even when the file holds fewer columns.
                            objDataSet.Tables.Add(dtCusRptSettings)
                            AppPaths.DataTableSchemas.AddDefaultCustomRptSettingTableColumns(dtCusRptSettings)
                            objDataSet.ReadXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml")
                            dtCusRptSettings = objDataSet.Tables("CustomReportSettings")

                            ' Single quotes are doubled for the Select filter. For example, the
                            ' name O'Neil becomes the filter '[Custom Report Name]='O''Neil''.
                            drDel = dtCusRptSettings.Select("[Custom Report Name]='" & AppGlobals.Tasks.oWizardDataASP.CustomReportName.Replace("'", "''") & "'")
                            For Each drSel In drDel
                                dtCusRptSettings.Rows.Remove(drSel)
                            Next
                            ' The table is rewritten without the removed rows before the duplicate
                            ' check below, so an edited report is no longer found under its old
                            ' name.
                            objDataSet.Tables(0).WriteXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml", System.Data.XmlWriteMode.IgnoreSchema)
                            dtCusRptSettings = Nothing
                            objDataSet = Nothing
                        End If
                    End If
                End If

                ' Appending goes through the same name check in both modes. A name that still
                ' exists after the edit-mode removal is rejected as a duplicate.
                If Not AppGlobals.AppInfo.NameAlreadyExists(AppGlobals.Tasks.oWizardDataASP.CustomReportName) Then
                    objDataSet = New DataSet
                    dtCusRptSettings = New DataTable("CustomReportSettings")
                    AppPaths.DataTableSchemas.AddDefaultCustomRptSettingTableColumns(dtCusRptSettings)
                    objDataSet.Tables.Add(dtCusRptSettings)
                    ' If the file does not exist yet, the new row goes into an empty table that
                    ' has only the default schema, and WriteXml then creates the file.
                    If System.IO.File.Exists(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml") Then
                        objDataSet.ReadXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml")
                        dtCusRptSettings = objDataSet.Tables("CustomReportSettings")
                    End If

                    If dtCusRptSettings Is Nothing Then Exit Function Else drNew = dtCusRptSettings.NewRow()
                    ' Names longer than 255 characters are cut. A 300-character name is stored as
                    ' its first 255 characters.
                    If AppGlobals.Tasks.oWizardDataASP.CustomReportName.Length <= 255 Then
                        drNew.Item("Custom Report Name") = AppGlobals.Tasks.oWizardDataASP.CustomReportName
                    Else
                        drNew.Item("Custom Report Name") = AppGlobals.Tasks.oWizardDataASP.CustomReportName.Substring(0, 255)
                    End If
                    drNew.Item("Description") = AppGlobals.Tasks.oWizardDataASP.Description
                    drNew.Item("Report Name") = AppGlobals.Tasks.oWizardDataASP.ReportName
                    drNew.Item("Selected Fields") = AppGlobals.Tasks.oWizardDataASP.SelectedFields
                    drNew.Item("Criteria") = AppGlobals.Tasks.oWizardDataASP.Criteria
                    'add the new row with value
                    dtCusRptSettings.Rows.Add(drNew)
                    'save the datatable
                    dtCusRptSettings.AcceptChanges()
                    drNew = Nothing
                    objDataSet.Tables(0).WriteXml(AppPaths.AppPaths.AppDataPath & "\ARKSPSettings\CustomReportSettings.xml")
                    blnUpdTemplate = True
                Else
                    MsgBox("Specified name already exists in the custom reports list. Please enter a new name", MsgBoxStyle.Information, AppGlobals.AppInfo.Msg_Com)
                    blnUpdTemplate = False
                End If

            Else
                MsgBox("Specify the custom report name.", MsgBoxStyle.Information, AppGlobals.AppInfo.Msg_Com)
                blnUpdTemplate = False
            End If

        Catch ex As Exception
            blnUpdTemplate = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "UpdateTemplateData()", ex.Message)
        Finally
            dtCusRptSettings = Nothing
            objDataSet = Nothing
        End Try

        Return blnUpdTemplate

    End Function

    'Template saving cancel button click
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    'Wizard back button click
    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackButton.Click
        CType(currentPage, IWizardPage).Navigate(PageDirection.Back)
        Me.Focus()
    End Sub

    'Wizard next button click
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        CType(currentPage, IWizardPage).Navigate(PageDirection.Next)
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Back and Next are each enabled when the matching argument is False. Finish follows canGoNext
    ''' only for a new report.
    ''' </summary>
    Public Sub UpdateNavigationForPage(ByVal canGoBack As Boolean, ByVal canGoNext As Boolean, ByVal ec As PageState) Handles currentPage.PageActivated
        BackButton.Enabled = Not canGoBack
        NextButton.Enabled = Not canGoNext
        If isEditMode = False Then
            FinishButton.Enabled = canGoNext
        End If
    End Sub

    ''' <summary>
    ''' After a move, both buttons take the arguments exactly as passed, and Finish is left
    ''' unchanged.
    ''' </summary>
    Public Sub UpdateNavigationAfterMove(ByVal canGoBack As Boolean, ByVal canGoNext As Boolean, ByVal ec As PageState) Handles currentPage.PageMoved
        BackButton.Enabled = canGoBack
        NextButton.Enabled = canGoNext
    End Sub

End Class
