Imports System.IO

Partial Public Class TaskRunnerForm

    ''' <summary>
    ''' Fills ScheduleJobs.CurrentSettings with the delivery options the main program saved for the
    ''' report (ReportExportSettings.xml): the task's row at the report's index when it is that
    ''' report's, else the report's first row; none gives empty options. The mail fields are filled
    ''' in the order the mail call hands them on: subject, body, recipients, cc, bcc; the zip named
    ''' by the mail call is not made, so it is not attached.
    ''' </summary>
    Public Sub RetrieveTaskDetailsFromDB(ByVal reportName As String, ByVal index As Integer)
        Dim settings As New DataSet
        Dim table As New DataTable("ReportExportSettings")
        Dim row As DataRow = Nothing
        settings.Tables.Add(table)
        AdminReport.ReportTableManager.AddDeliveryOptionColumns(table)
        If File.Exists(RuntimeConfig.ApplicationPath & "\ARKSPSettings\ReportExportSettings.xml") Then
            settings.ReadXml(RuntimeConfig.ApplicationPath & "\ARKSPSettings\ReportExportSettings.xml")
            Dim rows() As DataRow = table.Select("[Task Name]='" & EscapeFilterValue(ScheduleJobs.TaskName) & "'")
            If index < rows.Length AndAlso Field(rows(index), "Report Name") = reportName Then
                row = rows(index)
            Else
                For Each candidate As DataRow In rows
                    If Field(candidate, "Report Name") = reportName Then
                        row = candidate
                        Exit For
                    End If
                Next
            End If
        End If
        If row Is Nothing Then row = table.NewRow()
        ScheduleJobs.CurrentSettings = New ScheduleJobs.ReportSettings(reportName, Field(row, "Delivery Options"), Field(row, "Export Path"), Field(row, "Export Format"),
            Field(row, "Publish Path"), Field(row, "Publish Format"), Field(row, "Publish Option"), Field(row, "Print Settings"), Field(row, "File Options"),
            Field(row, "File Name Mask"), Field(row, "Header Name Masks"), Field(row, "IsLandscape Mode") = "True", 1, Number(row, "Page Left Margin"),
            Number(row, "Page Right Margin"), Field(row, "Page Raw Kind"), Number(row, "Page Top Margin"), Number(row, "Page Bottom Margin"), 0, 0,
            Field(row, "Email Subject"), Field(row, "Email Body Text"), Field(row, "Email Outbound Address"), "", Field(row, "Email Sender Address"), "",
            Field(row, "Email Attachment Format"), False)
    End Sub

    Private Shared Function Field(ByVal row As DataRow, ByVal column As String) As String
        Return If(IsDBNull(row(column)), "", CStr(row(column)))
    End Function

    Private Shared Function Number(ByVal row As DataRow, ByVal column As String) As Decimal
        Return If(IsDBNull(row(column)), 0D, CDec(row(column)))
    End Function

End Class
