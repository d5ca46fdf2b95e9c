using System;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Drawing;
using System.Windows.Forms;

namespace Pelvera.DirectoryServices
{
    /// <summary>
    /// Resolves names typed as mail recipients against the directory. It binds serverless, to
    /// the default naming context of the current domain (under Mono: the LDAP server that the
    /// appSettings System.DirectoryServices.DefaultLdapHost and DefaultLdapPort name).
    /// </summary>
    public class ActiveDirectory
    {
        private readonly string productTitle;

        public ActiveDirectory(string productTitle, string productShortName, string errorLogFile)
        {
            this.productTitle = productTitle;
        }

        /// <summary>
        /// Replaces each ";"-separated name in the box by the display name of the one user it
        /// matches (underlined), or of the user picked among several; a name matching nobody,
        /// or left unpicked, stays as typed in red.
        /// </summary>
        public void GetDisplayNames(RichTextBox box)
        {
            string[] names = box.Text.Split(';');
            box.Clear();
            foreach (string typed in names)
            {
                string name = typed.Trim();
                if (name.Length == 0)
                    continue;
                string filter = name.Contains("@") ? "(mail=" + Escape(name) + "*)" : "(name=" + Escape(name) + "*)";
                List<string> found = new List<string>();
                string resolved = null;
                foreach (SearchResult result in Search("(&(objectClass=person)" + filter + ")"))
                {
                    string display = DisplayName(result);
                    if (display == name)
                        resolved = display;
                    found.Add(display + " [" + Value(result, "mail") + "]");
                }
                if (found.Count == 1)
                    resolved = found[0].Substring(0, found[0].LastIndexOf(" ["));
                else if (found.Count > 1 && resolved == null)
                    using (AddressSelectionDialog dialog = new AddressSelectionDialog(string.Join(";", found.ToArray()), name))
                    {
                        dialog.Text = productTitle;
                        if (dialog.ShowDialog() == DialogResult.OK && dialog.HasSelection)
                            resolved = dialog.SelectedEntry;
                    }
                box.SelectionFont = new Font(box.Font, resolved != null ? FontStyle.Underline : FontStyle.Regular);
                box.SelectionColor = resolved != null ? Color.Black : Color.Red;
                box.AppendText(resolved ?? name);
                box.SelectionFont = box.Font;
                box.SelectionColor = Color.Black;
                box.AppendText("; ");
            }
        }

        /// <summary>
        /// The mail address of the user or group of that name, or the address given in a picked
        /// "Name [address]"; email is left as it is when nothing matches.
        /// </summary>
        public void GetEMailAddressForADObjects(string name, ref string email)
        {
            int open = name.LastIndexOf(" [");
            if (open > 0 && name.EndsWith("]"))
            {
                email = name.Substring(open + 2, name.Length - open - 3);
                return;
            }
            string filter = "(&(|(objectClass=person)(objectClass=group)(objectClass=groupOfNames))(|(name=" + Escape(name) + ")(displayName=" + Escape(name) + ")))";
            foreach (SearchResult result in Search(filter))
            {
                string mail = Value(result, "mail");
                if (mail.Length > 0)
                {
                    email = mail;
                    return;
                }
            }
        }

        private static SearchResultCollection Search(string filter)
        {
            DirectorySearcher searcher = new DirectorySearcher(new DirectoryEntry(), filter, new string[] { "cn", "displayName", "mail" });
            return searcher.FindAll();
        }

        private static string DisplayName(SearchResult result)
        {
            string display = Value(result, "displayName");
            return display.Length > 0 ? display : Value(result, "cn");
        }

        private static string Value(SearchResult result, string property)
        {
            ResultPropertyValueCollection values = result.Properties[property];
            return values != null && values.Count > 0 ? Convert.ToString(values[0]) : "";
        }

        /// <summary>The text as an LDAP filter value (RFC 4515).</summary>
        private static string Escape(string value)
        {
            return value.Replace("\\", "\\5c").Replace("*", "\\2a").Replace("(", "\\28").Replace(")", "\\29");
        }
    }
}
