using System;

namespace Pelvera.Office.Application.UI
{
    /// <summary>The view now shown (Nothing when none), with its title and description for the banner.</summary>
    public class ViewActivatedEventArgs : EventArgs
    {
        public ViewActivatedEventArgs(FormView view)
        {
            View = view;
            BannerTitle = view == null ? "" : view.Title;
            BannerDescription = view == null ? "" : view.Description;
        }

        public FormView View { get; private set; }
        public string BannerTitle { get; private set; }
        public string BannerDescription { get; private set; }
    }
}
