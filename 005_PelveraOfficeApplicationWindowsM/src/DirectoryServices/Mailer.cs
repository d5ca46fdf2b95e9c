using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Text;
using System.Windows.Forms;
using Pelvera.Office.Application.Logging;

namespace Pelvera.DirectoryServices
{
    /// <summary>
    /// E-mails a report: the body text, the report headers and the report rows as an HTML
    /// table. The mail server, its port and the sender come from the application's
    /// configuration file (system.net/mailSettings/smtp), as SmtpClient reads them.
    /// </summary>
    public class Mailer
    {
        /// <summary>Numbered as the callers' own mail result.</summary>
        public enum MailResult
        {
            Error = -1,
            Cancelled = 0,
            Sent = 1,
        }

        private readonly string productTitle;
        private readonly string reportTitle;
        private readonly bool rowsAsAttachment;
        private readonly int maxRows;
        private readonly string subject;
        private readonly string body;
        private readonly List<KeyValuePair<string, string>> headers = new List<KeyValuePair<string, string>>();

        /// <param name="exportFolder">The folder the report is exported to; the attachment is named after the report title.</param>
        /// <param name="rowsAsAttachment">The rows also go as a CSV attachment, and the mail shows the first 100.</param>
        /// <param name="maxRows">The most rows sent; 0 or less sends all.</param>
        public Mailer(string productTitle, string productShortName, string version, string reportTitle, string exportFolder,
            string errorLogFile, bool rowsAsAttachment, int maxRows, string subject, string body)
        {
            this.productTitle = productTitle;
            this.reportTitle = reportTitle;
            this.rowsAsAttachment = rowsAsAttachment;
            this.maxRows = maxRows;
            this.subject = subject;
            this.body = body;
        }

        public void AddReportHeader(string caption, string value)
        {
            headers.Add(new KeyValuePair<string, string>(caption, value));
        }

        /// <summary>Sends without asking; toAddress, cc and bcc are ";"-separated lists.</summary>
        public MailResult SendMailInScheduleMode(DataTable data, string toAddress, string cc, string bcc, string zipFile, bool attachZipFile)
        {
            return Send(data, toAddress, cc, bcc, subject, body, attachZipFile ? zipFile : null);
        }

        /// <summary>Asks for the recipients, subject and text, then sends.</summary>
        public MailResult ShowEmailDialog(DataTable data)
        {
            using (Form form = new Form())
            {
                form.Text = "E-mail report - " + productTitle;
                form.ClientSize = new System.Drawing.Size(460, 300);
                TextBox to = AddField(form, "To:", 10, ""), cc = AddField(form, "Cc:", 40, "");
                TextBox title = AddField(form, "Subject:", 70, string.IsNullOrEmpty(subject) ? reportTitle : subject);
                TextBox text = AddField(form, "Message:", 100, body);
                text.Multiline = true;
                text.Height = 150;
                Button send = new Button { Text = "Send", DialogResult = DialogResult.OK, Left = 290, Top = 262 };
                Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 375, Top = 262 };
                form.Controls.Add(send);
                form.Controls.Add(cancel);
                form.AcceptButton = send;
                form.CancelButton = cancel;
                if (form.ShowDialog() != DialogResult.OK)
                    return MailResult.Cancelled;
                MailResult result = Send(data, to.Text, cc.Text, "", title.Text, text.Text, null);
                MessageBox.Show(result == MailResult.Sent ? "The report was sent." : "The report could not be sent; see the error log.", productTitle);
                return result;
            }
        }

        private static TextBox AddField(Form form, string caption, int top, string value)
        {
            form.Controls.Add(new Label { Text = caption, Left = 10, Top = top + 3, Width = 70 });
            TextBox box = new TextBox { Text = value, Left = 85, Top = top, Width = 365 };
            form.Controls.Add(box);
            return box;
        }

        private MailResult Send(DataTable data, string to, string cc, string bcc, string mailSubject, string text, string zipFile)
        {
            try
            {
                using (MailMessage message = new MailMessage())
                using (SmtpClient client = new SmtpClient())
                {
                    AddAddresses(message.To, to);
                    AddAddresses(message.CC, cc);
                    AddAddresses(message.Bcc, bcc);
                    message.Subject = string.IsNullOrEmpty(mailSubject) ? reportTitle : mailSubject;
                    message.IsBodyHtml = true;
                    message.BodyEncoding = new UTF8Encoding(false);
                    int rows = maxRows > 0 ? Math.Min(maxRows, data.Rows.Count) : data.Rows.Count;
                    message.Body = Html(data, rowsAsAttachment ? Math.Min(rows, 100) : rows, text);
                    if (rowsAsAttachment)
                    {
                        message.Attachments.Add(new Attachment(new MemoryStream(Encoding.UTF8.GetBytes(Csv(data, rows))),
                            Path.HasExtension(reportTitle) ? reportTitle : reportTitle + ".csv"));
                    }
                    if (!string.IsNullOrEmpty(zipFile))
                        message.Attachments.Add(new Attachment(zipFile));
                    client.Send(message);
                }
                return MailResult.Sent;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Mailer", "Send()", ex.Message, to);
                return MailResult.Error;
            }
        }

        private static void AddAddresses(MailAddressCollection list, string addresses)
        {
            foreach (string address in (addresses ?? "").Split(';'))
                if (address.Trim().Length > 0)
                    list.Add(address.Trim());
        }

        private string Html(DataTable data, int rows, string text)
        {
            StringBuilder html = new StringBuilder("<html><body><p>");
            html.Append(WebUtility.HtmlEncode(text ?? "").Replace("\n", "<br>")).Append("</p><h3>")
                .Append(WebUtility.HtmlEncode(reportTitle)).Append("</h3><table>");
            foreach (KeyValuePair<string, string> header in headers)
                html.Append("<tr><td><b>").Append(WebUtility.HtmlEncode(header.Key)).Append(":</b></td><td>")
                    .Append(WebUtility.HtmlEncode(header.Value)).Append("</td></tr>");
            html.Append("</table><br><table border=\"1\" cellspacing=\"0\"><tr>");
            foreach (DataColumn column in data.Columns)
                html.Append("<th>").Append(WebUtility.HtmlEncode(column.ColumnName)).Append("</th>");
            html.Append("</tr>");
            for (int i = 0; i < rows; i++)
            {
                html.Append("<tr>");
                foreach (object value in data.Rows[i].ItemArray)
                    html.Append("<td>").Append(WebUtility.HtmlEncode(Convert.ToString(value))).Append("</td>");
                html.Append("</tr>");
            }
            return html.Append("</table></body></html>").ToString();
        }

        private static string Csv(DataTable data, int rows)
        {
            StringBuilder csv = new StringBuilder();
            List<string> cells = new List<string>();
            foreach (DataColumn column in data.Columns)
                cells.Add(column.ColumnName);
            for (int i = -1; i < rows; i++)
            {
                if (i >= 0)
                    cells = new List<string>(Array.ConvertAll(data.Rows[i].ItemArray, v => Convert.ToString(v)));
                csv.AppendLine(string.Join(",", cells.ConvertAll(c => "\"" + c.Replace("\"", "\"\"") + "\"")));
            }
            return csv.ToString();
        }
    }
}
