/*
 * Lists how long a stored credential is kept, numbered zero to three.
 */
namespace Pelvera.Office.Application.WindowsManagement
{
    public enum StoredCredentialPersistence
    {
        None = 0,
        Session = 1,
        LocalComputer = 2,
        Enterprise = 3,
    }
}
