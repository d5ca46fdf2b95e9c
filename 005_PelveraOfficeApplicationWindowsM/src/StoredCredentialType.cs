/*
 * Names the kinds of stored credential, each by a fixed number.
 */
namespace Pelvera.Office.Application.WindowsManagement
{
    public enum StoredCredentialType
    {
        None = 0,
        Generic = 1,
        DomainPassword = 2,
        DomainVisiblePassword = 4,
        DomainCertificate = 3,
        /// <summary>
        /// Holds the same value as Generic, so the two compare equal.
        /// </summary>
        ApplicationDefined = Generic,
    }
}
