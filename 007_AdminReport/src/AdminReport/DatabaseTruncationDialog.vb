' Lets the user pick a number of truncation days or turn truncation off. The caller presets
' SelectedDays and DisableTruncationEnabled, Load copies them into the controls, and the caller
' reads both properties back after closing.
Imports Pelvera.Office.Application.Logging

Namespace AdminReport
Public Class DatabaseTruncationDialog

    Private _truncationDays As Integer = 2
    Private _disableTruncation As Boolean = False

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        Try
            _truncationDays = Convert.ToInt32(TruncationDaysUpDown.Value)

            ' Reached only if the conversion succeeds; otherwise the error is logged and
            ' DialogResult stays unset.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("DatabaseTruncationDialog", "cmdOK_Click()", ex.Message)
        End Try
    End Sub

    Public Property SelectedDays() As Integer
        Get
            Return _truncationDays
        End Get
        Set(ByVal value As Integer)
            _truncationDays = value
        End Set
    End Property

    Public Property DisableTruncationEnabled() As Boolean
        Get
            Return _disableTruncation
        End Get
        Set(ByVal value As Boolean)
            _disableTruncation = value
        End Set
    End Property


    Private Sub DatabaseTruncationDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Zero means no preset, so the up-down keeps its designer value.
        If Me.SelectedDays <> 0 Then
            TruncationDaysUpDown.Value = Me.SelectedDays
        End If
        ' Raises CheckedChanged only when the value differs, which disables the day controls.
        DisableTruncationCheckBox.Checked = Me.DisableTruncationEnabled
        TruncationDaysUpDown.Focus()
    End Sub

    Private Sub DisableTruncationCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableTruncationCheckBox.CheckedChanged
        ' Written on every toggle, not on OK, so a cancelled dialog still reports the last
        ' checkbox state.
        _disableTruncation = DisableTruncationCheckBox.Checked
        TruncationDaysUpDown.Enabled = Not _disableTruncation
        DaysDescriptionLabel.Enabled = Not _disableTruncation
        DaysLabel.Enabled = Not _disableTruncation
    End Sub
End Class

End Namespace
