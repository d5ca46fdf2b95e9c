using System.Net;

namespace Pelvera.Office.Application.WindowsManagement
{
    /// <summary>The stored SQL logins; the same store as <see cref="WindowsProfileStore"/>.</summary>
    public static class PasswordStore
    {
        public static bool IsStored(string userName)
        {
            return WindowsProfileStore.CredentialExists(userName);
        }

        public static NetworkCredential GetProfile(string userName)
        {
            return WindowsProfileStore.GetCredential(userName);
        }
    }
}
