using System.Windows.Forms;

namespace Pelvera.Office.Application.UI
{
    /// <summary>
    /// A page that a NavigatorBase shows in its container panel. Title and Description go to the
    /// banner; Load, Validate and Save are the hooks the navigator calls.
    /// </summary>
    public class FormView : UserControl, IView
    {
        public FormView(string viewName)
        {
            ViewName = viewName;
        }

        public string ViewName { get; private set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public bool IsDirty { get; set; }

        /// <summary>The navigator showing this view; set before Load is called.</summary>
        public NavigatorBase Navigator { get; internal set; }

        /// <summary>Fills the view; called once, when the navigator first shows it.</summary>
        public new virtual void Load()
        {
        }

        /// <summary>Checks the entries before the view is left forward or finished.</summary>
        public new virtual bool Validate()
        {
            return true;
        }

        /// <summary>Keeps the entries; called after a successful Validate on next and finish.</summary>
        public virtual void Save()
        {
        }
    }
}
