' Lets the user build an output file name mask from angle-bracket tokens such as <ReportName> and
' keeps it in AppState.ReportProperties. When the page opens, it shows the report name and the
' stored mask. If any token is not allowed for the report type, it resets the mask to a default.
' It then fills a list of tokens with sample values. The Insert button and a double-click put the
' focused token at the caret in ResultFileNameBox. ValidatePage and SaveFileSettings store the
' mask with a space between tokens, which is the form OnPageOpen splits on.
Imports ReportWizard
#Region " Imports "

Imports System.Windows.Forms

Imports Pelvera.Office.Application.Logging

#End Region

Namespace Global.Pages

    Public Class FileSettingsPage


#Region " Private Members "


        ''' <summary>
        ''' Copied into ReportProperties.FileName by ValidatePage. It is set only by OnPageOpen for
        ''' a stored "Separate File" or by a click on SeparateFileRadio, and otherwise stays
        ''' Nothing.
        ''' </summary>
        Private m_strFileOption As String

        ''' <summary>
        ''' True until the first token insert. That insert moves the caret to the end of the
        ''' existing text so the token is appended there rather than placed at position 0. Later
        ''' inserts use wherever the user left the caret.
        ''' </summary>
        Private caretNeedsMove As Boolean

#End Region

#Region " Constructor "

        Public Sub New()

            MyBase.New()

            'Add the Eventhandler to show the status of the page.
            MyBase.AttachEventHandler(New PageHandler(AddressOf OnPageOpen))

            'Add the Eventhandler to recieve the current form status when called GetFormProperty
            MyBase.SubscribePageGetPropertyHandler(New PageHandler(AddressOf OnGetFormStatus))

            ' Set before InitializeComponent so the flag is ready before any control events can
            ' fire.
            caretNeedsMove = True
            Me.InitializeComponent()

        End Sub

#End Region


#Region " Button Events "

        ''' <summary>
        ''' ValidatePage runs first because it also writes the current mask into AppState, so the
        ''' dialog sees up-to-date settings. AllowNext is set only when the dialog returns OK.
        ''' </summary>
        Private Sub cmdApplyTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyToButton.Click

            If Me.ValidatePage Then
                Try

                    Using objadvSettings As New FileSettingsDialog(AppState.ReportProperties.ReportType, "FileSettings")
                        objadvSettings.ShowDialog()
                        If objadvSettings.DialogResult = DialogResult.OK Then
                            AppState.AllowNext = True
                        End If
                    End Using

                Catch ex As Exception
                    ' The exception is logged and swallowed, so the user stays on this page
                    ' without an error dialog.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("FileSettingsPage", "cmdApplyTo_Click()", ex.Message)
                End Try
            End If

        End Sub

#End Region

#Region " Base Class Events "

        Public Overrides Sub AddBaseClassHandlers()
            MyBase.AddBaseClassHandlers()


        End Sub

#End Region

#Region " Wizard Handlers "

        Private Sub OnPageOpen(ByVal o As WizardPage)

            ' The flag chooses whether the label shows the user's report name or the
            ' ARKReportName.
            If Not AppSettings.FlagCancelReportUser Then
                ReportSummaryLabel.Text = AppState.ReportProperties.UserReportName
            Else
                ReportSummaryLabel.Text = AppState.ReportProperties.ARKReportName
            End If

            If AppState.ReportProperties.FileName = "Separate File" Then
                SeparateFileRadio.Checked = True
                FileNamesCombo.Enabled = True
                ' This spaced display is temporary; the text box is overwritten after the token
                ' check below.
                Me.ResultFileNameBox.Text = AppState.ReportProperties.FileNameMask.Replace("><", "> <")
                ' The stored mask separates tokens with single spaces, so "<ReportName>
                ' <DateandTimeStamp>" splits into two tokens. Empty pieces from doubled spaces are
                ' skipped.
                Dim strFilename As String() = (AppState.ReportProperties.FileNameMask).Split(New Char() {" "c})
                For i As Integer = 0 To strFilename.Length - 1
                    If Not strFilename(i) = "" Then
                        ' Each report type allows its own token set. For example,
                        ' "<WebApplicationName>" passes for "Site" but not for "List". A report
                        ' type not listed here skips the check entirely.
                        Select Case AppState.ReportProperties.ReportType
                            Case "Web Application"
                                Select Case strFilename(i)
                                    Case "<ReportName>"
                                    Case "<WebApplicationName>"
                                    Case "<DateandTimeStamp>"
                                    Case Else
                                        ' The first token that is not allowed replaces the whole
                                        ' mask with this default and ends the scan. For a "Site"
                                        ' report, "<ReportName> <ListName>" becomes
                                        ' "<ReportName><DateandTimeStamp>".
                                        AppState.ReportProperties.FileNameMask = "<ReportName><DateandTimeStamp>"
                                        Exit For
                                End Select
                            Case "Site"
                                Select Case strFilename(i)
                                    Case "<ReportName>"
                                    Case "<SiteName>"
                                    Case "<ParentSiteName>"
                                    Case "<WebApplicationName>"
                                    Case "<DateandTimeStamp>"
                                    Case Else
                                        AppState.ReportProperties.FileNameMask = "<ReportName><DateandTimeStamp>"
                                        Exit For
                                End Select
                            Case "List"
                                Select Case strFilename(i)
                                    Case "<ReportName>"
                                    Case "<SiteName>"
                                    Case "<ParentSiteName>"
                                    Case "<ListName>"
                                    Case "<DateandTimeStamp>"
                                    Case Else
                                        AppState.ReportProperties.FileNameMask = "<ReportName><DateandTimeStamp>"
                                        Exit For
                                End Select
                        End Select
                    End If
                Next
                ' Removes the separating spaces for display, turning "<ReportName> <SiteName>"
                ' into "<ReportName><SiteName>".
                Me.ResultFileNameBox.Text = AppState.ReportProperties.FileNameMask.Replace("> <", "><")
                m_strFileOption = "Separate File"
            End If


            ' Cleared on every open so that reopening the page does not duplicate entries. The
            ' index used for each sub-item must match the order in which the items are added.
            Me.FileNameMaskList.Items.Clear()

            Select Case AppState.ReportProperties.ReportType

                Case "Web Application"

                    Me.FileNameMaskList.Items.Add("ReportName")
                    Me.FileNameMaskList.Items(0).SubItems.Add("Site Collection Summary")
                    Me.FileNameMaskList.Items.Add("WebApplicationName")
                    Me.FileNameMaskList.Items(1).SubItems.Add("SharePoint - 9003")
                    Me.FileNameMaskList.Items.Add("DateandTimeStamp")
                    Me.FileNameMaskList.Items(2).SubItems.Add("20101015-113750")
                Case "Site"

                    Me.FileNameMaskList.Items.Add("ReportName")
                    Me.FileNameMaskList.Items(0).SubItems.Add("Site Permissions")
                    Me.FileNameMaskList.Items.Add("SiteName")
                    Me.FileNameMaskList.Items(1).SubItems.Add("First Site")
                    Me.FileNameMaskList.Items.Add("ParentSiteName")
                    Me.FileNameMaskList.Items(2).SubItems.Add("First Site Collection")
                    Me.FileNameMaskList.Items.Add("WebApplicationName")
                    Me.FileNameMaskList.Items(3).SubItems.Add("SharePoint - 9003")
                    Me.FileNameMaskList.Items.Add("DateandTimeStamp")
                    Me.FileNameMaskList.Items(4).SubItems.Add("20101015-113750")
                Case "List"

                    Me.FileNameMaskList.Items.Add("ReportName")
                    Me.FileNameMaskList.Items(0).SubItems.Add("File Types")
                    Me.FileNameMaskList.Items.Add("ListName")
                    Me.FileNameMaskList.Items(1).SubItems.Add("Shared Documents")
                    Me.FileNameMaskList.Items.Add("SiteName")
                    Me.FileNameMaskList.Items(2).SubItems.Add("First Site")
                    Me.FileNameMaskList.Items.Add("ParentSiteName")
                    Me.FileNameMaskList.Items(3).SubItems.Add("First Site Collection")
                    Me.FileNameMaskList.Items.Add("DateandTimeStamp")
                    Me.FileNameMaskList.Items(4).SubItems.Add("20101015-113750")
            End Select

            ' Selecting and focusing the first item lets Insert work without a click. For any
            ' other report type the list stays empty and this is skipped.
            If Me.FileNameMaskList.Items.Count >= 1 Then
                Me.FileNameMaskList.Focus()
                Me.FileNameMaskList.Items(0).Selected = True
                Me.FileNameMaskList.Items(0).Focused = True
            End If

        End Sub

        ''' <summary>
        ''' Removes all spaces from the text box, then puts one space between adjacent tokens.
        ''' Unlike OnPageOpen, it accepts any token from the combined set regardless of report type.
        ''' </summary>
        Public Overrides Function ValidatePage() As Boolean
            ValidatePage = True
            ' FileName is written before the checks, and the mask is stored too, so a rejected
            ' mask is still left in AppState.
            AppState.ReportProperties.FileName = m_strFileOption
            If SeparateFileRadio.Checked = True Then
                Me.ResultFileNameBox.Text = ResultFileNameBox.Text.Replace(" ", "")
                AppState.ReportProperties.FileNameMask = Me.ResultFileNameBox.Text.Replace("><", "> <")

                ' An empty box, or one holding only spaces, ends up as an empty mask here.
                If Trim(AppState.ReportProperties.FileNameMask) = "" Then
                    MsgBox("Please select the file name mask.", MsgBoxStyle.Exclamation, AppSettings.ApplicationTitle)
                    ValidatePage = False
                    Exit Function
                Else
                    ' Text outside brackets stays attached to a token. For example,
                    ' "<ReportName>abc" is a single piece and fails the check.
                    Dim strNamear As String() = (AppState.ReportProperties.FileNameMask.ToString()).Split(New Char() {" "c})
                    For i As Integer = 0 To strNamear.Length - 1
                        If Not strNamear(i) = "" Then
                            Select Case strNamear(i)
                                Case "<ReportName>"
                                Case "<SiteName>"
                                Case "<ParentSiteName>"
                                Case "<WebApplicationName>"
                                Case "<ListName>"
                                Case "<DateandTimeStamp>"
                                Case Else
                                    MsgBox("Please select the correct file name mask", MsgBoxStyle.Exclamation, AppSettings.ApplicationTitle)
                                    ValidatePage = False
                                    ' Only the first bad piece produces a message.
                                    Exit For

                            End Select
                        End If
                    Next
                End If
            End If

            Return ValidatePage
        End Function

        ''' <summary>
        ''' Clicking the radio button records the option that ValidatePage later copies into
        ''' FileName.
        ''' </summary>
        Private Sub optSeperate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SeparateFileRadio.Click
            If SeparateFileRadio.Checked Then
                m_strFileOption = "Separate File"
            End If
        End Sub

        ''' <summary>
        ''' Enables the panel when the button becomes checked. Unchecking does not disable it again.
        ''' </summary>
        Private Sub optSeperate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SeparateFileRadio.CheckedChanged
            If SeparateFileRadio.Checked = True Then
                FileNameListPanel.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Runs when the base page asks for the form status and saves settings without validating
        ''' them.
        ''' </summary>
        Private Sub OnGetFormStatus(ByVal o As WizardPage)

            SaveFileSettings()

        End Sub

        ''' <summary>
        ''' Applies the same space removal and re-spacing as ValidatePage, plus a Trim, but checks
        ''' no tokens and does not touch m_strFileOption.
        ''' </summary>
        Private Sub SaveFileSettings()

            If SeparateFileRadio.Checked = True Then
                AppState.ReportProperties.FileName = "Separate File"
                ResultFileNameBox.Text = ResultFileNameBox.Text.Replace(" ", "")
                AppState.ReportProperties.FileNameMask = Trim(ResultFileNameBox.Text.Replace("><", "> <"))
            End If

        End Sub


#End Region

#Region " Event handlers for file name mask "

        Private Sub btnInsertFileName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertButton.Click

            Dim obj As Object
            Dim leng As Integer
            ' Focus returns to the list so the focused item stays valid after the button click.
            Me.FileNameMaskList.Focus()

            If caretNeedsMove Then
                ResultFileNameBox.SelectionStart = ResultFileNameBox.Text.Length
                caretNeedsMove = False
            End If

            ' Needs a focused list item. Nothing is inserted if the list was left empty.
            If Me.FileNameMaskList.FocusedItem Is Nothing Then Exit Sub
            ' The list item text has no brackets, so they are added here. "SiteName" becomes
            ' "<SiteName>".
            obj = "<" & DirectCast(Me.FileNameMaskList.FocusedItem.Text, String) & ">"

            leng = ResultFileNameBox.SelectionStart

            ' Inserts at the caret rather than appending, so the user can place a token between
            ' existing ones.
            ResultFileNameBox.Text = ResultFileNameBox.Text.Insert(leng, obj)

            ' Moves the caret past the inserted token so the next insert follows it. With
            ' "<ReportName>" and the caret at 12, inserting "<SiteName>" leaves the caret at 22.
            ResultFileNameBox.SelectionStart = leng + obj.Length

        End Sub

        ''' <summary>
        ''' Does the same as the Insert button for a double-clicked item, except that it does not
        ''' refocus the list first.
        ''' </summary>
        Private Sub lstviewFileNameMask_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNameMaskList.DoubleClick
            If caretNeedsMove Then
                ResultFileNameBox.SelectionStart = ResultFileNameBox.Text.Length

                caretNeedsMove = False
            End If

            If Me.FileNameMaskList.FocusedItem Is Nothing Then Exit Sub
            Dim obj As Object = "<" & DirectCast(Me.FileNameMaskList.FocusedItem.Text, String) & ">"
            Dim _lenght As Integer = ResultFileNameBox.SelectionStart
            ResultFileNameBox.Text = ResultFileNameBox.Text.Insert(_lenght, obj)
            ResultFileNameBox.SelectionStart = _lenght + obj.Length
        End Sub

#End Region

    End Class

End Namespace
