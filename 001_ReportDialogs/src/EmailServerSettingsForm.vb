Imports System.IO
Imports System.Reflection
Imports Pelvera.Office.Application.Logging

Public Class EmailServerSettingsForm
#Region " private /public Methods "
    Private Sub EmailServerSettingsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SmtpServerTextBox.CanFocus Then
            SmtpServerTextBox.Focus()
        End If

        Dim strMailServer As String = ""
        Dim strWSSSiteUrl As String = ""
        Dim strWSSUserName As String = ""
        Dim strWSSPassword As String = ""
        Dim strWSSNTDomainName As String = ""
        Dim strSMTPServerPort As String = ""
        Dim strFromAddress As String = ""
        Dim strToAddress As String = ""
        Dim strMailSubject As String = ""
        Dim strBody As String = ""

        Dim intLastSelectedOption As Integer
        Dim dateLastExecuted As DateTime
        Dim bUnAttendedExportEnable As Boolean
        Dim sSharePointWSSPwd As String

        intLastSelectedOption = 2
        dateLastExecuted = #1/1/1111#
        sSharePointWSSPwd = ""
        bUnAttendedExportEnable = False


        '  Obtain the values for the controls


        AppPaths.AppPaths.ReadServerSettings(sSharePointWSSPwd, strWSSSiteUrl, strWSSUserName, strWSSPassword, strWSSNTDomainName, strMailServer, strFromAddress, strToAddress, strMailSubject, strBody, strSMTPServerPort, intLastSelectedOption, dateLastExecuted, bUnAttendedExportEnable)

        ' Only the server name and From address are put into controls after the read; the other
        ' variables passed to ReadServerSettings are not used again by this form.
        SmtpServerTextBox.Text = strMailServer
        txtEmailFromAddress.Text = strFromAddress

    End Sub

    Private Function IsValidMailID(ByVal MailID As String) As Boolean
        IsValidMailID = False

        If MailID.Contains("@") Then
            ' Extract email address from the given text and use for sending mail
            Dim strMailAddress As String = MailID.ToString()

            Dim tokens() As String = strMailAddress.Split("@"c)
            Dim i As Integer = 0
            ' Because the text contains "@", Split yields at least two tokens, so this branch
            ' handles exactly two; three or more means a second "@".
            If tokens.Length <= 2 Then
                For Each token As String In tokens

                    ' Only the domain token at index 1 is examined. The loop always returns on its
                    ' second pass, so the local part is checked only through tokens(0) below.
                    If i = 1 Then
                        If (token.Contains(".")) Then
                            ' The token contains ".", so the split yields at least two parts and
                            ' both indexes exist. The first two parts and the last part are checked:
                            ' "b..c" fails because part 1 is empty. The local part must not be empty.
                            Dim newtoken() As String = token.Split("."c)

                            If tokens(0) = "" Or newtoken(0).ToString() = "" Or newtoken(1).ToString() = "" Or newtoken(newtoken.Length - 1) = "" Then
                                IsValidMailID = False
                                MessageBox.Show("Enter a valid e-mail address as given in the example.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                IsValidMailID = True
                            End If
                        Else
                            IsValidMailID = False
                            MessageBox.Show("Enter a valid e-mail address as given in the example.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        Return IsValidMailID

                    End If
                    i = i + 1
                Next
            Else
                IsValidMailID = False
                MessageBox.Show("Enter a valid e-mail address as given in the example.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Else
            IsValidMailID = False
            MessageBox.Show("Enter a valid e-mail address as given in the example.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Function
#End Region

#Region " Controls' Eventhandlers "

#Region " Email Server Settings "

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim bUnAttendedExportEnable As Boolean
        Dim strMailServer As String
        Dim strFromAddress As String
        Dim intLastSelectedOption As Integer = 2
        strFromAddress = ""
        strMailServer = ""
        bUnAttendedExportEnable = False

        strMailServer = Trim(SmtpServerTextBox.Text)
        strFromAddress = Trim(txtEmailFromAddress.Text)

        ' Checks run in the order server, sender, address format. Each failure shows a message and
        ' leaves the dialog open for correction. IsValidMailID shows its own message, so its
        ' failure needs no Else branch.
        If strMailServer <> "" Then

            If strFromAddress <> "" Then

                If IsValidMailID(strFromAddress) Then
                    ' Use export settings
                    Try

                        ' Dialog result OK is set only after both saves, so any exception leaves
                        ' the dialog open; it is logged and reported to the user.
                        ' SaveServerSettings logs its own errors and returns False instead of throwing.
                        If Not AppPaths.AppPaths.SaveServerSettings("", GridDisplayFunctions2.StatusUpdater, intLastSelectedOption, "", "", "", "", strMailServer, strFromAddress, "", "", "", "", 2, #1/1/1111#, False) Then
                            MessageBox.Show("The e-mail server settings could not be saved.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        ' Runs only after SaveServerSettings returns True. UpdateSettings logs and
                        ' swallows its own exceptions, so a failure to rewrite the XML file still
                        ' lets the dialog close with OK.
                        UpdateSettings()
                        Me.DialogResult = DialogResult.OK
                        Me.Close()

                    Catch ex As Exception
                        ' An exception thrown by the save call lands here. DialogResult stays
                        ' unset and the form stays open.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailServerSettings", MethodBase.GetCurrentMethod.Name, ex.Message)
                        MessageBox.Show("The e-mail server settings could not be saved.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try


                End If
            Else
                MessageBox.Show("Enter a valid From (Sender) e-mail address.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Else
            MessageBox.Show("Enter a valid SMTP Server name.", AppPaths.AppPaths.GetAppIdentity().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    ''' <summary>
    ''' Nothing is saved. Closing a modal form without setting DialogResult gives its caller Cancel.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rewrites the SMTP server and sender columns in every row of ReportExportSettings.xml and
    ''' leaves other columns as read. If the file does not exist, nothing is created or written. The
    ''' values are re-read and trimmed from the text boxes, so they match what OkButton_Click
    ''' validated and saved.
    ''' </summary>
    Private Sub UpdateSettings()

        Dim oDataTableForm As System.Data.DataTable
        Dim oFloXMLDataSet As DataSet
        Dim bdefaultLocation As Boolean = True
        Dim oRowData As DataRow()
        Dim oRowItem As DataRow

        oFloXMLDataSet = New DataSet
        oDataTableForm = New DataTable("ReportExportSettings")

        Try
            If (File.Exists(AppPaths.AppPaths.SettingsPath & "\ARKSPSettings\ReportExportSettings.xml")) Then
                ' The table is added to the data set and given its schema before ReadXml, so the
                ' file's rows load into this named table under that schema.
                oFloXMLDataSet.Tables.Add(oDataTableForm)
                AppPaths.DataTableSchemas.AddSchema(oDataTableForm)
                oFloXMLDataSet.ReadXml(AppPaths.AppPaths.SettingsPath & "\ARKSPSettings\ReportExportSettings.xml")
                oDataTableForm = oFloXMLDataSet.Tables("ReportExportSettings")
                oRowData = oDataTableForm.Select()

                For Each oRowItem In oRowData
                    oRowItem("SMTP Server Name") = Trim(SmtpServerTextBox.Text)
                    oRowItem("Email Sender Address") = Trim(txtEmailFromAddress.Text)
                Next oRowItem
                ' The edits are committed before writing. Only Tables(0), the table added above,
                ' is written back, and it overwrites the file.
                oDataTableForm.AcceptChanges()
                oFloXMLDataSet.Tables(0).WriteXml(AppPaths.AppPaths.SettingsPath & "\ARKSPSettings\ReportExportSettings.xml")
                oDataTableForm = Nothing
                oFloXMLDataSet = Nothing
                bdefaultLocation = True

            End If
        Catch ex As Exception
            ' Read and write errors are logged and not rethrown, so the caller cannot tell whether
            ' the file was updated.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailServerSettings", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Resolves a non-empty To list through AppPaths.ExtractRTLUserListFromTextBox, writes the
    ''' result back into strTo by reference and also returns it. A null or empty strTo is returned
    ''' untouched, and strCc is neither read nor changed.
    ''' </summary>
    Private Function CheckNames(Optional ByRef strTo As String = "", Optional ByRef strCc As String = "") As String

        Try
            If Not String.IsNullOrEmpty(strTo) Then
                GridDisplayFunctions2.StatusUpdater.OnProcessStatusUpdate("Checking Names...")
                GridDisplayFunctions2.StatusUpdater.MarqueeStyle = True
                strTo = AppPaths.AppPaths.ExtractRTLUserListFromTextBox(strTo, True)
                GridDisplayFunctions2.StatusUpdater.MarqueeStyle = False
            End If
        Catch ex As Exception
            ' On failure the marquee is switched off and the shared StatusUpdater is set to
            ' Nothing, so later code reading it gets Nothing. strTo keeps its input value because
            ' the assignment never completed.
            GridDisplayFunctions2.StatusUpdater.MarqueeStyle = False
            GridDisplayFunctions2.StatusUpdater = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailSettings", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
        Return strTo
    End Function

End Class
