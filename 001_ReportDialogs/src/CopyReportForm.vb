' A modal dialog that collects a new name and description for copying the custom report passed to
' its constructor. The OK handler validates the name and description and exposes them through
' SaveAs and NewReportDescription. It sets DialogResult to OK only when every check passes, and a
' key filter blocks some file-name characters while the user types.
Imports Pelvera.Office.Application.Logging
Public Class CopyReportForm

#Region "Variable"
    ''' <summary>
    ''' Source report name from the constructor, copied into the read-only source box only when the
    ''' form is first shown.
    ''' </summary>
    Private strName As String
    Private _SaveAs As String
    Private _CopyDes As String
#End Region

#Region "Constructor"
    Public Sub New(ByVal cName As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        strName = cName
    End Sub
#End Region

#Region "Properties"
    Public Property SaveAs() As String
        Get
            Return _SaveAs
        End Get
        Set(ByVal value As String)
            _SaveAs = value
        End Set
    End Property

    Public Property NewReportDescription() As String
        Get
            Return _CopyDes
        End Get
        Set(ByVal value As String)
            _CopyDes = value
        End Set
    End Property
#End Region

#Region "Controls Events"
    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        Try
            ' The checks run in a fixed order and stop at the first failure, focusing the
            ' offending box. The order is non-empty name, not already used, legal characters, then
            ' non-empty description.
            If Trim(SaveAsTextBox.Text) <> "" Then
                ' A True result is treated as a name that already exists, so only False lets the
                ' copy proceed.
                If AppGlobals.AppInfo.IsValidCustomReportName(Trim(SaveAsTextBox.Text)) = False Then
                    If IsValidFileNameOrPath(Trim(SaveAsTextBox.Text)) = True Then
                        If Trim(DescriptionTextBox.Text) <> "" Then
                            ' Values are stored trimmed, so "  Sales Q1 " is returned as "Sales
                            ' Q1".
                            SaveAs = Trim(SaveAsTextBox.Text)
                            NewReportDescription = Trim(DescriptionTextBox.Text)
                            ' Setting DialogResult on a modal form closes it, so the caller reads
                            ' SaveAs only after OK.
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                        Else
                            MsgBox("Enter a valid custom report description.", MsgBoxStyle.Information, AppGlobals.AppInfo.ApplicationName)
                            DescriptionTextBox.Focus()
                        End If
                    Else
                        MsgBox("Enter a valid custom report name.", MsgBoxStyle.Information, AppGlobals.AppInfo.ApplicationName)
                        SaveAsTextBox.Focus()
                    End If
                Else
                    MsgBox("Specified report '" & Trim(SaveAsTextBox.Text) & "' already exists. Enter a different name.", MsgBoxStyle.Information, AppGlobals.AppInfo.ApplicationName)
                    SaveAsTextBox.Focus()
                End If
            Else
                MsgBox("Enter a valid custom report name.", MsgBoxStyle.Information, AppGlobals.AppInfo.ApplicationName)
                SaveAsTextBox.Focus()
            End If
        Catch ex As Exception
            ' Any exception is logged and shown; DialogResult stays unset, so the dialog stays open.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CRCopyReport", "UpdateTemplateData()", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, AppGlobals.AppInfo.ApplicationName)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects a name containing any listed character, including the apostrophe. For example,
    ''' "Q1/Sales" gives False, and "Q1 Sales" gives True.
    ''' </summary>
    Private Function IsValidFileNameOrPath(ByVal name As String) As Boolean
        ' Returns false if File Name or Path is invalid
        If name.Contains("/") Or name.Contains("\") Or name.Contains("|") Or name.Contains("?") _
            Or name.Contains("<") Or name.Contains(">") Or name.Contains(":") Or name.Contains(Chr(34)) Or name.Contains("*") Or name.Contains("'") Then
            Return False
        End If
        Return True
    End Function

    Private Sub CRCopyReport_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        SourceTextBox.Text = strName
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blocks only typed keys, so pasted text can still carry these characters. That is why
    ''' IsValidFileNameOrPath is still checked on OK.
    ''' </summary>
    Private Sub txtSaveAs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SaveAsTextBox.KeyDown

        If e.KeyValue = Keys.OemQuestion Or e.KeyValue = Keys.OemPipe Or e.KeyValue = Keys.Multiply Or e.KeyValue = Keys.OemQuotes Then
            e.SuppressKeyPress = True
        End If
        ' e.Modifiers must equal Shift alone. Shift with the 8, semicolon, comma or period key is
        ' suppressed, but the unshifted keys are allowed.
        If e.Modifiers = Keys.Shift And e.KeyValue = Keys.D8 Then
            e.SuppressKeyPress = True
        End If

        If e.Modifiers = Keys.Shift And e.KeyValue = Keys.OemSemicolon Then
            e.SuppressKeyPress = True
        End If

        If e.Modifiers = Keys.Shift And e.KeyValue = Keys.Oemcomma Then
            e.SuppressKeyPress = True
        End If

        If e.Modifiers = Keys.Shift And e.KeyValue = Keys.OemPeriod Then
            e.SuppressKeyPress = True
        End If

    End Sub
#End Region

End Class
