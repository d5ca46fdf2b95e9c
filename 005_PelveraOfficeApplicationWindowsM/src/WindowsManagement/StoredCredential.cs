// Stand-in for the Windows credential manager (advapi32 CredRead/CredWrite/CredDelete/
// CredEnumerate): the credentials live in one XML file under the user's application data
// folder (~/.config/Pelvera/Credentials/credentials.xml under Mono), each keyed by its target
// name and type as the credential manager keys them. Passwords are kept encrypted for the
// current user with ProtectedData (DPAPI on Windows, Mono's per-user key pair elsewhere).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace Pelvera.Office.Application.WindowsManagement
{
    /// <summary>
    /// One stored credential: a target name with a user name and password. The stores of this
    /// namespace are views over the same file, so a credential written through one is read
    /// through the others.
    /// </summary>
    public static class StoredCredential
    {
        private static readonly object fileLock = new object();

        internal static string FilePath
        {
            get
            {
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                    Path.Combine("Pelvera", Path.Combine("Credentials", "credentials.xml")));
            }
        }

        /// <summary>Removes the credential of that target and type; throws when there is none.</summary>
        public static void Delete(string target, StoredCredentialType type)
        {
            lock (fileLock)
            {
                XmlDocument doc = Load();
                XmlElement node = Find(doc, target, type);
                if (node == null)
                    throw new InvalidOperationException("Element not found: no stored credential for '" + target + "'.");
                doc.DocumentElement.RemoveChild(node);
                Save(doc);
            }
        }

        /// <summary>The credential of that target, or null.</summary>
        internal static NetworkCredential Read(string target, StoredCredentialType type)
        {
            lock (fileLock)
            {
                XmlElement node = Find(Load(), target, type);
                if (node == null)
                    return null;
                byte[] secret = ProtectedData.Unprotect(Convert.FromBase64String(node.GetAttribute("password")), null, DataProtectionScope.CurrentUser);
                return new NetworkCredential(node.GetAttribute("user"), Encoding.UTF8.GetString(secret));
            }
        }

        /// <summary>Adds the credential, or replaces the one with the same target and type.</summary>
        internal static void Write(string target, string userName, string password, StoredCredentialType type)
        {
            lock (fileLock)
            {
                XmlDocument doc = Load();
                XmlElement node = Find(doc, target, type);
                if (node == null)
                {
                    node = doc.CreateElement("credential");
                    node.SetAttribute("target", target);
                    node.SetAttribute("type", type.ToString("d"));
                    doc.DocumentElement.AppendChild(node);
                }
                node.SetAttribute("user", userName);
                byte[] secret = ProtectedData.Protect(Encoding.UTF8.GetBytes(password ?? ""), null, DataProtectionScope.CurrentUser);
                node.SetAttribute("password", Convert.ToBase64String(secret));
                Save(doc);
            }
        }

        /// <summary>The target names of the stored credentials of that type, sorted.</summary>
        internal static string[] Targets(StoredCredentialType type)
        {
            List<string> names = new List<string>();
            lock (fileLock)
            {
                foreach (XmlElement node in Load().DocumentElement.SelectNodes("credential"))
                    if (node.GetAttribute("type") == type.ToString("d"))
                        names.Add(node.GetAttribute("target"));
            }
            names.Sort(StringComparer.OrdinalIgnoreCase);
            return names.ToArray();
        }

        private static XmlElement Find(XmlDocument doc, string target, StoredCredentialType type)
        {
            foreach (XmlElement node in doc.DocumentElement.SelectNodes("credential"))
                if (string.Equals(node.GetAttribute("target"), target, StringComparison.OrdinalIgnoreCase)
                    && node.GetAttribute("type") == type.ToString("d"))
                    return node;
            return null;
        }

        private static XmlDocument Load()
        {
            XmlDocument doc = new XmlDocument();
            if (File.Exists(FilePath))
                doc.Load(FilePath);
            else
                doc.AppendChild(doc.CreateElement("credentials"));
            return doc;
        }

        private static void Save(XmlDocument doc)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            doc.Save(FilePath);
        }
    }
}
