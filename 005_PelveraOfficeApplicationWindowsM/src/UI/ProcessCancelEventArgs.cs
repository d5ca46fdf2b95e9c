using System.ComponentModel;

namespace Pelvera.Office.Application.UI
{
    /// <summary>Raised when the user presses Cancel; setting Cancel to True refuses the request.</summary>
    public class ProcessCancelEventArgs : CancelEventArgs
    {
    }
}
