' Edits the current report's export file settings: whether it goes to a separate file, the file
' name mask, and the report header lines. Initialize reads Header, Watermark and FieldNames from
' ReportManager.CurrentReport into the controls. ValidateSettings, and MoveFromFileMask when the
' page loses focus, write them back. The mask is stored with a space between tokens ("<ReportName>
' <SiteName>") but shown joined in the text box. Each header is stored as one "Name: Value" string
' and shown as a two-column row in HeaderMaskList. FileOptionForm dialogs edit the mask and add
' headers, and ApplyToForm opens only after ValidateSettings has saved the settings.
Imports Pelvera.Office.Application
''' <summary>
''' Represents a page for specifying File settings for all Report Exports
''' </summary>
''' <remarks></remarks>
Public Class FileSettingsPage
    Inherits UiFramework.WizardPageBase

    ''' <summary>
    ''' Creates a new instance of <see cref="FileSettingsPage"/>.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        pageReady = True
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private pageReady As Boolean
    ''' <summary>
    ''' Set to "Separate File" when Initialize finds that header, the radio is clicked, or
    ''' ValidateSettings finds the radio checked; ValidateSettings then copies it to Header.
    ''' </summary>
    Dim filetype As String

    ''' <summary>
    ''' Validates the file name mask and saves the file settings of the current report.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ValidateSettings() As Boolean
        Dim ret As Boolean = True
        ' When the radio is not checked, filetype keeps its earlier value, so Header gets whatever
        ' Initialize or a click last stored, or Nothing if neither ran.
        If SeparateFileRadio.Checked Then filetype = "Separate File"
        ReportManager.CurrentReport.Header = filetype
        If SeparateFileRadio.Checked Then
            'Filename
            Me.FileNameMaskTextBox.Text = FileNameMaskTextBox.Text.Replace(" ", "")
            ReportManager.CurrentReport.Watermark = FileNameMaskTextBox.Text.Replace("><", "> <")

            ' A mask that is empty or only spaces is rejected, and the token check is skipped.
            If Trim(ReportManager.CurrentReport.Watermark) = "" Then
                MsgBox("Select a file name mask.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                ret = False
            Else
                ' Literal text stuck to a token stays in that token, so "<ReportName>abc" fails.
                ' Empty parts from repeated spaces are skipped below.
                Dim FMask As String() = ReportManager.CurrentReport.Watermark.Split(" ")
                Dim L As Integer
                For L = 0 To FMask.Length - 1
                    If FMask(L) <> "" Then
                        ' The empty cases accept the six known tokens. Any other token fails the
                        ' page.
                        Select Case FMask(L)
                            Case "<ReportName>"

                            Case "<SiteName>"

                            Case "<ParentSiteName>"

                            Case "<WebApplicationName>"

                            Case "<ListName>"

                            Case "<DateandTimeStamp>"

                            Case Else
                                MsgBox("Please select the correct file name mask", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                                ret = False
                                ' Stops at the first bad token so only one message appears. The
                                ' headers below are still saved even though the result is False.
                                Exit For
                        End Select
                    End If
                Next
            End If

            ' With no rows, FieldNames is cut to an empty array, which Initialize later treats as
            ' "no saved headers" and fills with defaults.
            If Me.HeaderMaskList.Items.Count = 0 Then
                Array.Resize(ReportManager.CurrentReport.FieldNames, 0)


            Else
                Dim ReportHeaders As String()
                Dim Itr1 As Integer
                Dim itr2 As Integer
                ' One entry per row. The inner loop starts at the first subitem and overwrites on
                ' each pass, so only the last subitem is kept. A row with no subitems leaves its
                ' entry Nothing.
                ReDim ReportHeaders(HeaderMaskList.Items.Count - 1)
                For Itr1 = 0 To Me.HeaderMaskList.Items.Count - 1
                    For itr2 = 1 To Me.HeaderMaskList.Items.Item(Itr1).SubItems.Count - 1
                        ReportHeaders(Itr1) = Me.HeaderMaskList.Items.Item(Itr1).Text & ": " & Me.HeaderMaskList.Items.Item(Itr1).SubItems.Item(itr2).Text

                    Next
                Next
                ReportManager.CurrentReport.FieldNames = ReportHeaders
            End If
        End If


        Return ret
    End Function
    ''' <summary>
    ''' Initializes the settings page for Apply on all Report Exports
    ''' </summary>
    ''' <param name="o"></param>
    ''' <remarks></remarks>
    Private Sub FileSettingsPage_Initialize(ByVal o As UiFramework.WizardPageBase) Handles Me.Initialize
        ' A new report shows its ReportPath, and an existing one shows its OutputFileName.
        If Not DatabaseManager.IsExistingReport Then
            ReportNameLabel.Text = ReportManager.CurrentReport.ReportPath

        Else
            ReportNameLabel.Text = ReportManager.CurrentReport.OutputFileName

        End If
        ' Changing the index raises SelectedIndexChanged, which sets the example label.
        Me.FileNameComboBox.SelectedIndex = 0
        If ReportManager.CurrentReport.Header = "Separate File" Then
            SeparateFileRadio.Checked = True

            Dim flemas As String()

            FileNameComboBox.Enabled = True
            ' The spaced form is only temporary: the joined form is written to the text box after
            ' the check below.
            Me.FileNameMaskTextBox.Text = ReportManager.CurrentReport.Watermark.Replace("><", "> <")
            flemas = ReportManager.CurrentReport.Watermark.Split(" ")
            Dim itr As Integer
            For itr = 0 To flemas.Length - 1
                If flemas(itr) <> "" Then
                    ' The allowed tokens depend on the report type. "Web Application" allows
                    ' ReportName, WebApplicationName and DateandTimeStamp. "Site" adds SiteName
                    ' and ParentSiteName but drops ListName. "List" allows ListName but not
                    ' WebApplicationName. Other report names are not checked.
                    Select Case ReportManager.CurrentReport.ReportName
                        Case "Web Application"
                            Select Case flemas(itr)
                                Case "<ReportName>"

                                Case "<WebApplicationName>"

                                Case "<DateandTimeStamp>"

                                Case Else
                                    ' On the first token not allowed for the type, the whole mask
                                    ' is replaced with the default and checking stops. For
                                    ' example, a List report with "<WebApplicationName>" gets
                                    ' "<ReportName><DateandTimeStamp>".
                                    ReportManager.CurrentReport.Watermark = "<ReportName><DateandTimeStamp>"
                                    Exit For
                            End Select
                        Case "Site"
                            Select Case flemas(itr)
                                Case "<ReportName>"

                                Case "<SiteName>"

                                Case "<ParentSiteName>"

                                Case "<WebApplicationName>"

                                Case "<DateandTimeStamp>"

                                Case Else
                                    ReportManager.CurrentReport.Watermark = "<ReportName><DateandTimeStamp>"
                                    Exit For
                            End Select
                        Case "List"
                            Select Case flemas(itr)
                                Case "<ReportName>"

                                Case "<SiteName>"

                                Case "<ParentSiteName>"

                                Case "<ListName>"

                                Case "<DateandTimeStamp>"

                                Case Else
                                    ReportManager.CurrentReport.Watermark = "<ReportName><DateandTimeStamp>"
                                    Exit For
                            End Select
                    End Select
                End If
            Next
            ' The text box shows the tokens joined. A later save adds the spaces back.
            Me.FileNameMaskTextBox.Text = ReportManager.CurrentReport.Watermark.Replace("> <", "><")
            ' Keeps "Separate File" for ValidateSettings, which copies filetype to Header.
            filetype = "Separate File"

        End If
        ' The list is rebuilt from the report on every Initialize, so unsaved rows from an earlier
        ' visit are dropped.
        HeaderMaskList.Items.Clear()
        HeaderMaskList.FullRowSelect = True
        If ReportManager.CurrentReport.FieldNames.Length <> 0 Then
            RemoveButton.Enabled = True
            Dim Header As String
            Dim Item As String()
            For Each Header In ReportManager.CurrentReport.FieldNames
                If Header <> "" Then
                    ' All text after the first ": " becomes the value:
                    ' "Criteria: a: b" gives "Criteria" and "a: b". An entry without ": " has no
                    ' Item(1).
                    Item = Header.Split(New String() {": "}, 2, System.StringSplitOptions.None)
                    Me.HeaderMaskList.Items.Add(Item(0)).SubItems.Add(Item(1))

                Else
                    ' An empty stored entry disables Remove. Later entries in the loop do not
                    ' enable it again.
                    Me.RemoveButton.Enabled = False
                End If

            Next
        Else
            ' With no saved headers, defaults are added for the report type. "List" also gets a
            ' List Template row. Other report names get no rows, yet Remove stays enabled.
            RemoveButton.Enabled = True
            Select Case ReportManager.CurrentReport.ReportName
                Case "Web Application"

                    HeaderMaskList.Items.Add("Report Category").SubItems.Add("<Report Category>")
                    HeaderMaskList.Items.Add("Report Name").SubItems.Add("<Report Name>")
                    HeaderMaskList.Items.Add("Scope").SubItems.Add("<Scope>")
                    HeaderMaskList.Items.Add("URL").SubItems.Add("<URL>")
                    HeaderMaskList.Items.Add("Number of records").SubItems.Add("<Number of records>")
                    HeaderMaskList.Items.Add("Criteria").SubItems.Add("<Criteria>")
                    HeaderMaskList.Items.Add("Date range").SubItems.Add("<Date range>")

                Case "Site"

                    HeaderMaskList.Items.Add("Report Category").SubItems.Add("<Report Category>")
                    HeaderMaskList.Items.Add("Report Name").SubItems.Add("<Report Name>")
                    HeaderMaskList.Items.Add("Scope").SubItems.Add("<Scope>")
                    HeaderMaskList.Items.Add("URL").SubItems.Add("<URL>")
                    HeaderMaskList.Items.Add("Number of records").SubItems.Add("<Number of records>")
                    HeaderMaskList.Items.Add("Criteria").SubItems.Add("<Criteria>")
                    HeaderMaskList.Items.Add("Date range").SubItems.Add("<Date range>")

                Case "List"

                    HeaderMaskList.Items.Add("Report Category").SubItems.Add("<Report Category>")
                    HeaderMaskList.Items.Add("Report Name").SubItems.Add("<Report Name>")
                    HeaderMaskList.Items.Add("Scope").SubItems.Add("<Scope>")
                    HeaderMaskList.Items.Add("URL").SubItems.Add("<URL>")
                    HeaderMaskList.Items.Add("Number of records").SubItems.Add("<Number of records>")
                    HeaderMaskList.Items.Add("Criteria").SubItems.Add("<Criteria>")
                    HeaderMaskList.Items.Add("List Template").SubItems.Add("<List Template>")
                    HeaderMaskList.Items.Add("Date range").SubItems.Add("<Date range>")

            End Select

        End If
        HeaderMaskList.Focus()
        ' Selecting and focusing the first row gives RemoveButton, which removes FocusedItem, a
        ' row to act on.
        If Me.HeaderMaskList.Items.Count >= 1 Then
            HeaderMaskList.Focus()
            Me.HeaderMaskList.Items(0).Selected = True
            Me.HeaderMaskList.Items(0).Focused = True

        End If

    End Sub

    Private Sub FileNameComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileNameComboBox.SelectedIndexChanged
        ' Only these three combo texts change the example label. Any other text leaves the
        ' previous example.
        If FileNameComboBox.Text = "Report Name - Date and Time Stamp" Then
            FileNameExampleLabel.Text = "e.g. 'Report Name [20070230 024556]'"
        ElseIf FileNameComboBox.Text = "Report Name - Numerical Order" Then
            FileNameExampleLabel.Text = "e.g. 'Report Name [1]'"
        ElseIf FileNameComboBox.Text = "Report Name - Alphabetical Order" Then
            FileNameExampleLabel.Text = "e.g. 'Report Name [a]'"
        End If
        Me.FileNameExampleLabel.Refresh()
    End Sub

    Private Sub ApplyToButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyToButton.Click
        ' ApplyToForm opens only when validation passes, and by then ValidateSettings has already
        ' written the mask, Header and FieldNames into CurrentReport.
        If ValidateSettings() Then
            Try
                Dim obj As New ApplyToForm(ReportManager.CurrentReport.ReportName, "FileSettings")

                Using obj
                    obj.ShowDialog()
                    If obj.DialogResult = DialogResult.OK Then
                        ' Only an OK result marks the report as loaded.
                        ReportManager.IsReportLoaded = True
                    End If
                End Using

            Catch ex As Exception
                ' Only the exception message is logged and it is not rethrown, so the page stays
                ' open.
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FileSettingsPage", "cmdApplyTo_Click()", ex.Message)
            End Try
        End If
    End Sub

    Public Overrides Sub OnPageRefresh()
        MyBase.OnPageRefresh()

    End Sub

    ''' <summary>
    ''' Records the choice so that ValidateSettings writes "Separate File" to Header.
    ''' </summary>
    Private Sub SeparateFileRadio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SeparateFileRadio.Click
        If Me.SeparateFileRadio.Checked Then
            filetype = "Separate File"
        End If
    End Sub

    Private Sub SeparateFileRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SeparateFileRadio.CheckedChanged
        ' Unchecking the radio does not disable HeaderPanel again.
        If Me.SeparateFileRadio.Checked = True Then
            Me.HeaderPanel.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the page's settings whenever the page loses focus, without the mask check that
    ''' ValidateSettings does.
    ''' </summary>
    Private Sub Control_LostFocus(ByVal o As UiFramework.WizardPageBase) Handles Me.LostFocus
        MoveFromFileMask()

    End Sub
    ''' <summary>
    ''' Saves the file name mask and the report headers when the page is left.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MoveFromFileMask()
        If Me.SeparateFileRadio.Checked Then
            ' Unlike ValidateSettings, Header is set here directly and not through filetype.
            ReportManager.CurrentReport.Header = "Separate File"
            Me.FileNameMaskTextBox.Text = Me.FileNameMaskTextBox.Text.Replace(" ", "")
            ' Uses the same space handling as ValidateSettings, plus a trim, but checks no tokens.
            ' An empty or unknown mask is stored as it is.
            ReportManager.CurrentReport.Watermark = Trim(Me.FileNameMaskTextBox.Text.Replace("><", "> <"))

            If Me.HeaderMaskList.Items.Count = 0 Then
                Array.Resize(ReportManager.CurrentReport.FieldNames, 0)


            Else
                Dim ReportHeaders As String()
                Dim Itr1 As Integer
                Dim itr2 As Integer
                ReDim ReportHeaders(HeaderMaskList.Items.Count - 1)
                For Itr1 = 0 To Me.HeaderMaskList.Items.Count - 1
                    ' Uses the same row-to-string rule as ValidateSettings: only the last subitem
                    ' of a row is kept, after "Name: ".
                    For itr2 = 1 To Me.HeaderMaskList.Items.Item(Itr1).SubItems.Count - 1
                        ReportHeaders(Itr1) = Me.HeaderMaskList.Items.Item(Itr1).Text & ": " & Me.HeaderMaskList.Items.Item(Itr1).SubItems.Item(itr2).Text

                    Next
                Next
                ReportManager.CurrentReport.FieldNames = ReportHeaders
            End If
        End If
    End Sub

    Private Sub ModifyFileNameMaskButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModifyFileNameMaskButton.Click
        ' The dialog starts from the mask as shown, and the text box is replaced only on OK. The
        ' spaces are added when the settings are saved.
        Dim ModifyFileName As New FileOptionForm("FileNameMask", Me.FileNameMaskTextBox.Text)
        ModifyFileName.ShowDialog()
        If ModifyFileName.DialogResult = DialogResult.OK Then
            Me.FileNameMaskTextBox.Text = ModifyFileName.ResultFileNameBox.Text
        End If
        ModifyFileName.Dispose()
    End Sub

    Private Sub ModifyReportHeaderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModifyReportHeaderButton.Click
        ' The header dialog opens empty. On OK, its name and value boxes become a new row at the
        ' end of the list.
        Dim ModifyReportHead As New FileOptionForm("ReportHeader", "")
        ModifyReportHead.ShowDialog()
        If ModifyReportHead.DialogResult = DialogResult.OK Then
            Me.HeaderMaskList.Items.Add(ModifyReportHead.HeaderNameBox.Text).SubItems.Add(ModifyReportHead.ResultHeaderValueBox.Text)
            If Me.HeaderMaskList.Items.Count > 0 Then
                RemoveButton.Enabled = True
                HeaderMaskList.Focus()
                ' The first row is selected, not the new one, so Remove acts on the first row
                ' unless the user picks another.
                Me.HeaderMaskList.Items(0).Selected = True
                Me.HeaderMaskList.Items(0).Focused = True

            End If
        End If
        ModifyReportHead.Dispose()
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Me.HeaderMaskList.Focus()
        If Me.HeaderMaskList.Items.Count > 0 Then
            ' Removes the focused row, not necessarily the selected one.
            Me.HeaderMaskList.FocusedItem.Remove()
            If Me.HeaderMaskList.Items.Count = 0 Then
                RemoveButton.Enabled = False
            Else
                Me.HeaderMaskList.Focus()
                ' Moves the selection and focus to the last remaining row so that the next Remove
                ' has a target.
                Me.HeaderMaskList.Items(Me.HeaderMaskList.Items.Count - 1).Selected = True
                Me.HeaderMaskList.Items(Me.HeaderMaskList.Items.Count - 1).Focused = True


            End If
        End If
    End Sub
End Class
