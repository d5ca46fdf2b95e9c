using System.Net;

namespace Pelvera.Office.Application.WindowsManagement
{
    /// <summary>The stored logon profiles as a list; the same store as <see cref="WindowsProfileStore"/>.</summary>
    public static class CredentialStore
    {
        /// <summary>True when a profile is stored for the user name.</summary>
        public static bool LoadCredentials(string userName)
        {
            return WindowsProfileStore.CredentialExists(userName);
        }

        public static NetworkCredential GetCredentials(string userName)
        {
            return WindowsProfileStore.GetCredential(userName);
        }

        /// <summary>The names of all stored profiles, sorted.</summary>
        public static string[] AllProfiles()
        {
            return StoredCredential.Targets(StoredCredentialType.Generic);
        }
    }
}
