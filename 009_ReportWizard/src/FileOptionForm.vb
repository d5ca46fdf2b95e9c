''' <summary>
''' Builds either a file-name mask or a report header from tokens in angle brackets, depending on
''' the mode string passed to the constructor. On Shown it reveals only the panel for that mode and
''' fills a two-column list with the tokens for the current report's category, shown next to sample
''' values. Double-clicking a list row, or pressing the matching insert button, splices
''' "&lt;token&gt;" into the result text box at the caret. OK checks the text, stores a file-name
''' mask on ReportManager.CurrentReport in file-name mode, and closes with DialogResult.OK. Cancel
''' just closes.
''' </summary>
Public Class FileOptionForm
    ''' <summary>
    ''' All four insert handlers share this flag. Only the first insert made in this form instance
    ''' moves the caret to the end of the existing text, so a preloaded value is appended to rather
    ''' than prefixed. Later inserts go wherever the caret is.
    ''' </summary>
    Dim isFirstInsert As Boolean = True
    Private mflagnamemask As String = ""
    Private reportname As String = ""
    ''' <summary>
    ''' Any flagnamemask other than exactly "FileNameMask" (the comparison is case-sensitive) puts
    ''' the form in header mode. rp is used only in file-name mode, where Shown copies it into
    ''' ResultFileNameBox.
    ''' </summary>
    Public Sub New(ByVal flagnamemask As String, Optional ByVal rp As String = "")
        InitializeComponent()
        mflagnamemask = flagnamemask
        reportname = rp
        If mflagnamemask = "FileNameMask" Then
            Me.Text = "File Name Option"
        Else
            Me.Text = "Add Report Header"
        End If
    End Sub

    ''' <summary>
    ''' The lists are cleared before being refilled, so showing the form again does not duplicate
    ''' rows.
    ''' </summary>
    Private Sub FileOption_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If mflagnamemask = "FileNameMask" Then
            FileNamePanel.Enabled = True
            FileNamePanel.Visible = True
            FileNameMasksLabel.Visible = True
            FileNameMaskDescLabel.Visible = True
            FileNameValueLabel.Visible = True
            HeaderPanel.Enabled = False
            HeaderPanel.Visible = False
            HeaderNameLabel.Visible = False
            HeaderNameBox.Visible = False
            HeaderValueLabel.Visible = False

            HeaderMasksLabel.Visible = False
            HeaderDescLabel.Visible = False

            ' Seeds the editor with the value given to the constructor. Header mode leaves
            ' ResultHeaderValueBox as it is.
            ResultFileNameBox.Text = reportname
            FileNameMaskList.Items.Clear()
            ' The rows offered depend on the category, and a category matching none of the three
            ' cases leaves the list empty. The second column only displays sample values. The
            ' check in OK accepts any of the six known tokens, whatever the category.
            Select Case ReportManager.CurrentReport.ReportCategory
                Case "Web Application"
                    FileNameMaskList.Items.Add("ReportName")
                    ' Index-based SubItems access works because the list was just cleared, so row
                    ' n is the nth Add in this case.
                    FileNameMaskList.Items(0).SubItems.Add("Site Collection Summary")
                    FileNameMaskList.Items.Add("WebApplicationName")
                    FileNameMaskList.Items(1).SubItems.Add("SharePoint - 9003")
                    FileNameMaskList.Items.Add("DateandTimeStamp")
                    FileNameMaskList.Items(2).SubItems.Add("20101015-113750")
                Case "Site"
                    FileNameMaskList.Items.Add("ReportName")
                    FileNameMaskList.Items(0).SubItems.Add("Site Permissions")
                    FileNameMaskList.Items.Add("SiteName")
                    FileNameMaskList.Items(1).SubItems.Add("First Site")
                    FileNameMaskList.Items.Add("ParentSiteName")
                    FileNameMaskList.Items(2).SubItems.Add("First Site Collection")
                    FileNameMaskList.Items.Add("WebApplicationName")
                    FileNameMaskList.Items(3).SubItems.Add("SharePoint - 9003")
                    FileNameMaskList.Items.Add("DateandTimeStamp")
                    FileNameMaskList.Items(4).SubItems.Add("20101015-113750")
                Case "List"
                    FileNameMaskList.Items.Add("ReportName")
                    FileNameMaskList.Items(0).SubItems.Add("File Types")
                    FileNameMaskList.Items.Add("ListName")
                    FileNameMaskList.Items(1).SubItems.Add("Shared Documents")
                    FileNameMaskList.Items.Add("SiteName")
                    FileNameMaskList.Items(2).SubItems.Add("First Site")
                    FileNameMaskList.Items.Add("ParentSiteName")
                    FileNameMaskList.Items(3).SubItems.Add("First Site Collection")
                    FileNameMaskList.Items.Add("DateandTimeStamp")
                    FileNameMaskList.Items(4).SubItems.Add("20101015-113750")
            End Select
            ' The insert handlers read FocusedItem, so the first row is selected and focused here.
            ' Without this, the insert button does nothing until the user clicks a row. The count
            ' check stops Items(0) from throwing when the category matched nothing.
            If FileNameMaskList.Items.Count >= 1 Then
                FileNameMaskList.Focus()
                FileNameMaskList.Items(0).Selected = True
                FileNameMaskList.Items(0).Focused = True
            End If
        Else
            HeaderPanel.Enabled = True
            HeaderPanel.Visible = True
            HeaderNameLabel.Visible = True
            HeaderNameBox.Visible = True
            HeaderValueLabel.Visible = True

            HeaderMasksLabel.Visible = True
            HeaderDescLabel.Visible = True

            FileNamePanel.Enabled = False
            FileNamePanel.Visible = False
            FileNameMasksLabel.Visible = False
            FileNameMaskDescLabel.Visible = False
            FileNameValueLabel.Visible = False
            ' Same clear-then-fill pattern as the file-name list, but with header tokens.
            HeaderMaskList.Items.Clear()
            Select Case ReportManager.CurrentReport.ReportCategory
                Case "Web Application"
                    ' Add returns the new item, so its sample value is attached in one chained
                    ' call.
                    HeaderMaskList.Items.Add("Report Category").SubItems.Add("Web Application")
                    HeaderMaskList.Items.Add("Report Name").SubItems.Add("Blocked File Types")
                    HeaderMaskList.Items.Add("Scope").SubItems.Add("All web applications")
                    HeaderMaskList.Items.Add("URL").SubItems.Add("All")
                    HeaderMaskList.Items.Add("Number of records").SubItems.Add("1196")
                    HeaderMaskList.Items.Add("Criteria").SubItems.Add("[Web Title]= 'First Site'")
                    HeaderMaskList.Items.Add("Date range").SubItems.Add("Last 7 days")
                    HeaderMaskList.Items.Add("Data available since").SubItems.Add("11/11/2011")
                Case "Site"
                    HeaderMaskList.Items.Add("Report Category").SubItems.Add("Site")
                    HeaderMaskList.Items.Add("Report Name").SubItems.Add("Site Permissions")
                    HeaderMaskList.Items.Add("Scope").SubItems.Add("Connected site and its sub-sites")
                    HeaderMaskList.Items.Add("URL").SubItems.Add("http://portal.example:9001")
                    HeaderMaskList.Items.Add("Number of records").SubItems.Add("875")
                    HeaderMaskList.Items.Add("Criteria").SubItems.Add("[Web Title]= 'First Site'")
                    HeaderMaskList.Items.Add("Date range").SubItems.Add("Last 7 days")
                    HeaderMaskList.Items.Add("Data available since").SubItems.Add("11/11/2011")
                Case "List"
                    HeaderMaskList.Items.Add("Report Category").SubItems.Add("List")
                    HeaderMaskList.Items.Add("Report Name").SubItems.Add("File Types")
                    HeaderMaskList.Items.Add("Scope").SubItems.Add("Connected list only")
                    HeaderMaskList.Items.Add("URL").SubItems.Add("http://portal.example:9001/CustomTestLibrary")
                    HeaderMaskList.Items.Add("Number of records").SubItems.Add("56")
                    HeaderMaskList.Items.Add("Criteria").SubItems.Add("[Web Title]= 'First Site'")
                    HeaderMaskList.Items.Add("List Template").SubItems.Add("All")
                    HeaderMaskList.Items.Add("Date range").SubItems.Add("Last 7 days")
                    HeaderMaskList.Items.Add("Data available since").SubItems.Add("11/11/2011")
            End Select
            If HeaderMaskList.Items.Count >= 1 Then
                HeaderMaskList.Focus()
                HeaderMaskList.Items(0).Selected = True
                HeaderMaskList.Items(0).Focused = True
            End If
        End If
    End Sub

#Region "Event Handler"
    ''' <summary>
    ''' Inserts at the caret and moves the caret past the inserted token, so successive inserts
    ''' chain. Example: with "&lt;ReportName&gt;" preloaded, the first insert sets the caret to 12.
    ''' Inserting "&lt;DateandTimeStamp&gt;" (18 characters) gives
    ''' "&lt;ReportName&gt;&lt;DateandTimeStamp&gt;" with the caret at 30.
    ''' </summary>
    Private Sub lvMaskkeHead_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNameMaskList.DoubleClick
        If isFirstInsert Then
            ResultFileNameBox.SelectionStart = ResultFileNameBox.Text.Length
            isFirstInsert = False
        End If
        Dim start As Integer
        ' Returns without change when no row has focus.
        If FileNameMaskList.FocusedItem Is Nothing Then Exit Sub
        Dim x As Object = "<" & FileNameMaskList.FocusedItem.Text & ">"
        start = ResultFileNameBox.SelectionStart
        ResultFileNameBox.Text = ResultFileNameBox.Text.Insert(start, x)
        ResultFileNameBox.SelectionStart = start + x.Length
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim bFlagOK As Boolean = True
        If mflagnamemask = "FileNameMask" Then
            ' Spaces are removed from the text box itself before checking, so the visible text
            ' stays stripped even if the check then fails.
            ResultFileNameBox.Text = ResultFileNameBox.Text.Replace(" ", "")
            ' Adjacent masks are split by exactly one space for the Split below. For example,
            ' "<ReportName><DateandTimeStamp>" becomes "<ReportName> <DateandTimeStamp>". The
            ' value is stored in CurrentReport only after it is checked.
            Dim mask As String = Trim(ResultFileNameBox.Text.Replace("><", "> <"))
            ' Text made only of spaces becomes empty after stripping and is rejected here.
            If Trim(mask) = "" Then
                MsgBox("Select atleast one file name mask.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                bFlagOK = False
                Exit Sub
            End If
            ' Each piece must be exactly one of the six tokens, so any literal text fails. For
            ' example, "<ReportName>_<SiteName>" contains no "><" pair, stays one piece and is
            ' rejected. Repeating a token, as in "<SiteName><SiteName>", passes.
            Dim s() As String = mask.Split(" "c)
            For i As Integer = 0 To s.Length - 1
                ' Empty pieces are skipped rather than rejected.
                If s(i) <> "" Then
                    If s(i) = "<ReportName>" Then
                    ElseIf s(i) = "<SiteName>" Then
                    ElseIf s(i) = "<ParentSiteName>" Then
                    ElseIf s(i) = "<WebApplicationName>" Then
                    ElseIf s(i) = "<ListName>" Then
                    ElseIf s(i) = "<DateandTimeStamp>" Then
                    Else
                        MsgBox("Please select the correct file name mask.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                        bFlagOK = False
                        Exit For
                    End If
                End If
            Next
            If bFlagOK Then
                ' The stored mask keeps single spaces between tokens, while the text box keeps
                ' them joined.
                ReportManager.CurrentReport.FileNameMask = mask
            End If
        Else
            ' Header mode only requires both boxes to be non-empty. It writes nothing to
            ' CurrentReport here and does not check token names in the value.
            If HeaderNameBox.Text = "" Then
                MsgBox("Enter report header name.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                bFlagOK = False
            ElseIf ResultHeaderValueBox.Text = "" Then
                MsgBox("Select atleast one report header mask.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                bFlagOK = False
            End If
        End If
        ' On any failed check the form stays open with its text intact, apart from the space
        ' stripping, so the user can correct it.
        If bFlagOK Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Closes without setting DialogResult to OK, so the caller does not see an OK result.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Same insertion logic as the file-name handlers, but it reads HeaderMaskList and writes into
    ''' ResultHeaderValueBox. It also shares the isFirstInsert flag.
    ''' </summary>
    Private Sub btnInsertheader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertHeaderButton.Click
        If isFirstInsert Then
            ResultHeaderValueBox.SelectionStart = ResultHeaderValueBox.Text.Length
            isFirstInsert = False
        End If
        Dim start As Integer
        If HeaderMaskList.FocusedItem Is Nothing Then Exit Sub
        Dim x As Object = "<" & HeaderMaskList.FocusedItem.Text & ">"
        start = ResultHeaderValueBox.SelectionStart
        ResultHeaderValueBox.Text = ResultHeaderValueBox.Text.Insert(start, x)
        ResultHeaderValueBox.SelectionStart = start + x.Length

    End Sub

    ''' <summary>
    ''' Button counterpart of the FileNameMaskList double-click, with the same caret handling and
    ''' the same silent exit when no row is focused.
    ''' </summary>
    Private Sub btnInsertFileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertFileNameButton.Click
        If isFirstInsert Then
            ResultFileNameBox.SelectionStart = ResultFileNameBox.Text.Length
            isFirstInsert = False
        End If
        Dim start As Integer
        If FileNameMaskList.FocusedItem Is Nothing Then Exit Sub
        Dim x As Object = "<" & FileNameMaskList.FocusedItem.Text & ">"
        start = ResultFileNameBox.SelectionStart
        ResultFileNameBox.Text = ResultFileNameBox.Text.Insert(start, x)
        ResultFileNameBox.SelectionStart = start + x.Length

    End Sub

    ''' <summary>
    ''' Double-click counterpart of the insert-header button. The caret moves to the end only if no
    ''' earlier insert in this form cleared isFirstInsert.
    ''' </summary>
    Private Sub lvHead_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeaderMaskList.DoubleClick
        If isFirstInsert Then
            ResultHeaderValueBox.SelectionStart = ResultHeaderValueBox.Text.Length
            isFirstInsert = False
        End If
        Dim start As Integer
        If HeaderMaskList.FocusedItem Is Nothing Then Exit Sub
        Dim x As Object = "<" & HeaderMaskList.FocusedItem.Text & ">"
        start = ResultHeaderValueBox.SelectionStart
        ResultHeaderValueBox.Text = ResultHeaderValueBox.Text.Insert(start, x)
        ResultHeaderValueBox.SelectionStart = start + x.Length
    End Sub
#End Region


End Class
