using System.Net;

namespace Pelvera.Office.Application.WindowsManagement
{
    /// <summary>Logon profiles kept in the credential store, keyed by user name.</summary>
    public static class WindowsProfileStore
    {
        public static bool CredentialExists(string userName)
        {
            return StoredCredential.Read(userName, StoredCredentialType.Generic) != null;
        }

        public static void AddCredential(string userName, string password)
        {
            StoredCredential.Write(userName, userName, password, StoredCredentialType.Generic);
        }

        public static void UpdateCredential(string userName, string password)
        {
            StoredCredential.Write(userName, userName, password, StoredCredentialType.Generic);
        }

        /// <summary>The stored user name and password, or null when none is stored.</summary>
        public static NetworkCredential GetCredential(string userName)
        {
            return StoredCredential.Read(userName, StoredCredentialType.Generic);
        }
    }
}
