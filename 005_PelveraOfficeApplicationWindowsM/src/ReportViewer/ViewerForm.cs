/*
 * Shows a report in a window: a toolbar, a label with the headers and note, and a read-only grid
 * bound to the report table. Export and printing go back to the report object. Print builds a
 * fresh Letter portrait document with half-inch margins and a 0.3 inch footer margin on each
 * click, and disposes it once the preview or print dialog closes.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Text;
using System.Windows.Forms;

namespace Pelvera.ReportViewer.Manager
{
    /// <summary>The viewer window: the report headers above a grid of the report's rows.</summary>
    internal sealed class ViewerForm : Form
    {
        private readonly Main report;
        private readonly DataGridView grid = new DataGridView();

        internal ViewerForm(Main report, string title)
        {
            this.report = report;
            Text = title;
            Width = 900;
            Height = 600;
            StartPosition = FormStartPosition.CenterScreen;

            var headers = new StringBuilder();
            foreach (KeyValuePair<string, string> header in report.Headers)
                headers.AppendLine(header.Key + ": " + header.Value);
            if (!string.IsNullOrEmpty(report.Note))
                headers.AppendLine(report.Note);
            var headerLabel = new Label { Text = headers.ToString(), Dock = DockStyle.Top, AutoSize = true, Padding = new Padding(6) };

            grid.Dock = DockStyle.Fill;
            grid.ReadOnly = true;
            grid.AllowUserToAddRows = false;
            grid.AllowUserToDeleteRows = false;
            grid.DataSource = report.ReportTable();
            // Column settings wait for binding to complete, since the columns created from the
            // data source only exist after it.
            grid.DataBindingComplete += (sender, e) => report.ApplyColumnProperties(grid);

            var tools = new ToolStrip { Dock = DockStyle.Top };
            if (report.AllowExport)
                tools.Items.Add("Export...", null, (sender, e) => report.ShowExportDialog());
            tools.Items.Add("Print Preview...", null, (sender, e) => Print(false));
            tools.Items.Add("Print...", null, (sender, e) => Print(true));

            // Docked controls are laid out from the last added, so the toolbar sits topmost, the
            // label below it, and the grid fills the rest.
            Controls.Add(grid);
            Controls.Add(headerLabel);
            Controls.Add(tools);
        }

        private void Print(bool toPrinter)
        {
            using (PrintDocument document = report.CreatePrintDocument("Letter", false, 0.5f, 0.5f, 0.5f, 0.5f, 0.3f))
            {
                if (!toPrinter)
                {
                    using (var preview = new PrintPreviewDialog { Document = document })
                        preview.ShowDialog(this);
                    return;
                }
                // Only an OK result prints; on cancel the document is just disposed.
                using (var dialog = new PrintDialog { Document = document, UseEXDialog = true })
                    if (dialog.ShowDialog(this) == DialogResult.OK)
                        document.Print();
            }
        }
    }
}
