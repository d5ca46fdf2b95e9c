using System;
using System.Windows.Forms;

namespace Pelvera.DirectoryServices
{
    /// <summary>
    /// Lets the user pick one of the directory entries that a typed name matched.
    /// </summary>
    public class AddressSelectionDialog : Form
    {
        private readonly ListBox list = new ListBox();
        private string selection = "";

        /// <param name="candidates">";"-separated entries, e.g. "Ann Lee [ann@example.com];Ann Ray [ray@example.com]".</param>
        /// <param name="typedName">The name as typed.</param>
        public AddressSelectionDialog(string candidates, string typedName)
        {
            Text = "Check names";
            ClientSize = new System.Drawing.Size(360, 240);
            Controls.Add(new Label { Text = "More than one entry matches \"" + typedName + "\". Select one:", Left = 10, Top = 10, Width = 340 });
            list.SetBounds(10, 35, 340, 160);
            foreach (string entry in (candidates ?? "").Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                list.Items.Add(entry.Trim());
            list.DoubleClick += delegate { DialogResult = DialogResult.OK; };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 190, Top = 205 };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 275, Top = 205 };
            Controls.AddRange(new Control[] { list, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
            FormClosed += delegate { if (DialogResult == DialogResult.OK && list.SelectedItem != null) selection = list.SelectedItem.ToString(); };
        }

        /// <summary>The entry picked, or "".</summary>
        public string SelectedEntry
        {
            get { return selection; }
            set { selection = value; }
        }

        public bool HasSelection
        {
            get { return selection.Length > 0; }
        }
    }
}
