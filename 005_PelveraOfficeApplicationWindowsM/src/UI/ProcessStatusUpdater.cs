/*
 * Keeps the open progress window in one field that the status, cancel and style members act on, so
 * updates show only while StartProcess runs, that is, from inside a ProcessStart handler. A nested
 * StartProcess saves the outer window and puts it back on return. An exception from the handler is
 * held until the window closes, then rethrown.
 */
using System;
using System.Drawing;
using System.Runtime.ExceptionServices;
using System.Windows.Forms;

namespace Pelvera.Office.Application.UI
{
    /// <summary>
    /// Runs a piece of work behind a modal progress window. StartProcess opens the window and,
    /// once it is shown, raises ProcessStart, in whose handler the caller does the work on the
    /// calling (UI) thread; the window closes and StartProcess returns when the handler ends.
    /// OnProcessStatusUpdate shows the status and lets the window repaint and take the Cancel
    /// click, which raises ProcessCancel and, unless the handler refuses it, sets IsCancelRequested.
    /// </summary>
    public class ProcessStatusUpdater
    {
        private ProgressWindow window;
        private bool canCancel;
        private bool marqueeStyle;

        /// <param name="canCancel">Whether the Cancel button starts enabled.</param>
        public ProcessStatusUpdater(bool canCancel)
        {
            this.canCancel = canCancel;
        }

        public event EventHandler<ProcessStartEventArgs> ProcessStart;
        public event EventHandler<ProcessCancelEventArgs> ProcessCancel;

        public bool IsCancelRequested { get; private set; }

        public bool CanCancel
        {
            get { return canCancel; }
            set
            {
                canCancel = value;
                if (window != null)
                    window.Cancel.Enabled = value;
            }
        }

        public bool MarqueeStyle
        {
            get { return marqueeStyle; }
            set
            {
                marqueeStyle = value;
                if (window != null)
                    window.Bar.Style = value ? ProgressBarStyle.Marquee : ProgressBarStyle.Continuous;
            }
        }

        public void StartProcess(object owner, string processName, object processStartInfo = null)
        {
            // The owner may be a Form or a control on one; a closed or hidden form is dropped, and
            // the dialog then has no owner and an empty caption.
            Form ownerForm = owner as Form;
            if (ownerForm == null && owner is Control)
                ownerForm = ((Control)owner).FindForm();
            if (ownerForm != null && (ownerForm.IsDisposed || !ownerForm.Visible))
                ownerForm = null;
            ProcessStartEventArgs args = new ProcessStartEventArgs(processName, processStartInfo);
            // Saved so a StartProcess called from inside a handler restores the outer window when
            // its own closes.
            ProgressWindow outer = window;
            Exception error = null;
            IsCancelRequested = false;
            using (ProgressWindow shown = new ProgressWindow(this, ownerForm == null ? "" : ownerForm.Text))
            {
                // The work waits for Shown so the window is visible first; Refresh paints it,
                // since nothing is pumped until the handler calls OnProcessStatusUpdate.
                shown.Shown += delegate
                {
                    shown.Refresh();
                    try
                    {
                        EventHandler<ProcessStartEventArgs> handler = ProcessStart;
                        if (handler != null)
                            handler(this, args);
                    }
                    catch (Exception ex)
                    {
                        // Caught so the window still closes and ShowDialog returns.
                        error = ex;
                    }
                    shown.Close();
                };
                window = shown;
                try
                {
                    shown.ShowDialog(ownerForm);
                }
                finally
                {
                    window = outer;
                }
            }
            if (error != null)
                ExceptionDispatchInfo.Capture(error).Throw();
        }

        public void OnProcessStatusUpdate(string statusText)
        {
            if (window == null)
                return;
            window.Status.Text = statusText;
            // DoEvents lets the window repaint and take a Cancel click while the handler holds the
            // UI thread; that click raises ProcessCancel inside this call.
            System.Windows.Forms.Application.DoEvents();
        }

        public void OnProcessStatusUpdate(string statusText, int percentageCompleted)
        {
            // ProgressBar.Value throws outside 0 to 100, so the value is clamped: 150 shows as
            // 100, -5 as 0.
            if (window != null)
                window.Bar.Value = Math.Max(0, Math.Min(100, percentageCompleted));
            OnProcessStatusUpdate(statusText);
        }

        /// <summary>Ends the process as cancelled: IsCancelRequested stays set and the window closes.</summary>
        public void CancelProcess()
        {
            IsCancelRequested = true;
            // Close on a modal window only ends the dialog once the running handler returns, so
            // the work goes on until the handler checks IsCancelRequested.
            if (window != null)
                window.Close();
        }

        private void RequestCancel()
        {
            ProcessCancelEventArgs e = new ProcessCancelEventArgs();
            EventHandler<ProcessCancelEventArgs> handler = ProcessCancel;
            if (handler != null)
                handler(this, e);
            // Cancel starts false, so with no handler, or one that leaves it, the request is
            // accepted; unlike CancelProcess, the window stays open.
            if (!e.Cancel)
                IsCancelRequested = true;
        }

        /// <summary>
        /// Fixed-size dialog without title-bar buttons whose status label, bar and Cancel button
        /// are public fields for the updater to set.
        /// </summary>
        private sealed class ProgressWindow : Form
        {
            public readonly Label Status = new Label();
            public readonly ProgressBar Bar = new ProgressBar();
            public readonly Button Cancel = new Button();

            public ProgressWindow(ProcessStatusUpdater updater, string caption)
            {
                Text = caption;
                FormBorderStyle = FormBorderStyle.FixedDialog;
                ControlBox = false;
                ShowInTaskbar = false;
                StartPosition = FormStartPosition.CenterParent;
                ClientSize = new Size(400, 110);
                Status.SetBounds(12, 10, 376, 34);
                Bar.SetBounds(12, 48, 376, 20);
                Bar.Style = updater.marqueeStyle ? ProgressBarStyle.Marquee : ProgressBarStyle.Continuous;
                // In the 400-pixel-wide client area the button ends at 313 + 75 = 388, leaving the
                // same 12-pixel margin as the left side.
                Cancel.SetBounds(313, 76, 75, 25);
                Cancel.Text = "Cancel";
                Cancel.Enabled = updater.canCancel;
                Cancel.Click += delegate { updater.RequestCancel(); };
                Controls.AddRange(new Control[] { Status, Bar, Cancel });
            }
        }
    }
}
