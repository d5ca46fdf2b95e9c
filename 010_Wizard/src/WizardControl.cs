/*
 * Runs a wizard made of pages that form a doubly linked chain, with a container that shows one
 * page at a time. AddPage links each new page after the last one added and numbers it. Start makes
 * the container visible and calls Navigate, which on its first call shows the first page. Each
 * later Navigate asks the current page whether it may move, raises PageChanged, swaps the hosted
 * page while raising its Hiding, Hidden, Showing and Shown events, refreshes it if flagged, and
 * reports whether the first or last page is reached. The PreviousPage and NextPage getters step
 * over pages marked IsSkipped, so skipped pages drop out of navigation without being unlinked.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;

namespace Wizard
{
    public delegate void PageEventHandler(WizardPage Sender);
    public delegate void PageHandler(WizardPage Sender);

	/// <summary>
	/// One step of the wizard, linked to its neighbours and carrying the flags the container reads
	/// when moving between pages.
	/// </summary>
	public class WizardPage : System.Windows.Forms.UserControl
	{
        private System.Windows.Forms.ErrorProvider ErrorProvider;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public WizardPage()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

            mNextPage = null;
            mPrevPage = null;
            mIsLoading = false;
            mCompleted = false;
            // Starts as true so the first time the page is shown, Navigate calls RefreshContent.
            mNeedsRefresh = true;
            mAllowForward = true;
            mIsSkipped = false;
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.ErrorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // ErrorProvider
            // 
            this.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.ErrorProvider.ContainerControl = this;
            // 
            // WizardPage
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "WizardPage";
            this.Size = new System.Drawing.Size(534, 214);
            ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider)).EndInit();
            this.ResumeLayout(false);
        }
		#endregion

        #region Wizard Page Events

        public event PageHandler Activated;
        public event PageEventHandler Showing;
        public event PageEventHandler Shown;
        public event PageEventHandler Hiding;
        public event PageEventHandler Hidden;

        #endregion

        #region Data Members

        #region Design
        string mStepTitle;
        string mStepDescription;
        bool mIsLoading;
        bool mCompleted;
        bool mIsSkipped;
        bool mNeedsRefresh;
        bool mAllowForward;
        /// <summary>
        /// Raw links, which can point at skipped pages; they are set only through SetNextPage,
        /// which keeps both directions in step.
        /// </summary>
        WizardPage mPrevPage;
        WizardPage mNextPage;
        /// <summary>
        /// Set by WizardPageContainer.AddPage to the page's position in the order pages were added,
        /// starting at 0.
        /// </summary>
        int mPageIndex;

        #endregion
        #endregion

        #region Design properties
        [Category("WizargPage"),Description("The string to be displayed as step title")]
        public string StepTitle
        {
            set
            {
                mStepTitle = value;
            }
            get
            {
                return mStepTitle;
            }
        }
        [Category("WizargPage"), Description("The string to be displayed as step description")]
        public string StepDescription
        {
            set
            {
                mStepDescription = value;
            }
            get
            {
                return mStepDescription;
            }
        }
        [DefaultValue(true)]
        public bool NeedsRefresh
        {
            set
            {
                mNeedsRefresh = value;
            }
            get
            {
                return mNeedsRefresh;
            }
        }
        [DefaultValue(true)]
        public bool AllowForward
        {
            set
            {
                mAllowForward = value;
            }
            get
            {
                return mAllowForward;
            }
        }
        [DefaultValue(false)]
        public bool IsSkipped
        {
            set
            {
                mIsSkipped = value;
            }
            get
            {
                return mIsSkipped;
            }
        }
        #endregion

        #region Run time properties
        [Browsable(false)]
        public bool IsLoading
        {
            set
            {
                mIsLoading = value;
            }
            get
            {
                return mIsLoading;
            }
        }
        /// <summary>
        /// Setting this to true also sets AllowForward to true; setting it to false leaves
        /// AllowForward unchanged.
        /// </summary>
        [Browsable(false)]
        public bool Completed
        {
            set
            {
                mCompleted = value;
                if (value)
                    mAllowForward = true;
            }
            get
            {
                return mCompleted;
            }
        }
        [Category("WizargPage")]
        public int PageIndex
        {
            set
            {
                mPageIndex = value;
            }
            get
            {
                return mPageIndex;
            }
        }
        #endregion

        /// <summary>
        /// Walks back over skipped pages recursively, so with A, B (skipped), C, C.PreviousPage
        /// returns A; it is null when every earlier page is skipped.
        /// </summary>
        [Browsable(false)]
        public WizardPage PreviousPage
        {
            get
            {
                if (null == mPrevPage)
                    return null;

                if (mPrevPage.IsSkipped)
                    return mPrevPage.PreviousPage;
                else
                    return mPrevPage;
            }
        }

        /// <summary>
        /// Mirrors PreviousPage going forward, so a run of skipped pages at the end makes this null
        /// and the page counts as the last one.
        /// </summary>
        [Browsable(false)]
        public WizardPage NextPage
        {
            get
            {
                if (null == mNextPage)
                    return null;

                if (mNextPage.IsSkipped)
                    return mNextPage.NextPage;
                else
                    return mNextPage;               
            }
        }

        /// <summary>
        /// Also points the new page's back link at this page, which is what lets PreviousPage walk
        /// the chain backwards.
        /// </summary>
        public void SetNextPage(WizardPage Page)
        {
            mNextPage = Page;
            if (null != Page)
                Page.mPrevPage = this;
        }

        public bool HasPreviousPage()
        {
            return null != PreviousPage;
        }

        public bool HasNextPage()
        {
            return null != NextPage;
        }

        /// <summary>
        /// Searches the raw links forward first and then backward, skipped pages included, and
        /// returns the first page whose runtime type is exactly the given type; subclasses do not
        /// match, and this page itself is not examined.
        /// </summary>
        public WizardPage FindPageOfType(Type types)
        {
            WizardPage page = mNextPage;
            while (page != null)
            {
                if (page.GetType().Equals(types))
                    return page;
                page = page.mNextPage;
            }

            page = mPrevPage;
            while (page != null)
            {
                if (page.GetType().Equals(types))
                    return page;
                page = page.mPrevPage;
            }

            return null;
        }
 
        #region Virtual methods
        public virtual bool CanGoBack()
        {
            return HasPreviousPage();
        }

        /// <summary>
        /// Both CanGoForward and CanFinish depend on CanProceed, so an override that returns false
        /// blocks the Next move and the finish alike.
        /// </summary>
        public virtual bool CanGoForward()
        {
            return HasNextPage() && CanProceed();
        }

        /// <summary>
        /// True only on the last non-skipped page, the opposite case to CanGoForward.
        /// </summary>
        public virtual bool CanFinish()
        {
            return !HasNextPage() && CanProceed();
        }
 
        /// <summary>
        /// Clears NeedsRefresh, so Navigate will not refresh this page again until NeedsRefresh is
        /// set back to true; overrides should call this base or clear the flag themselves.
        /// </summary>
        public virtual void RefreshContent()
        {
            this.Refresh();
            mNeedsRefresh = false;
        }

        public virtual bool CanProceed()
        {
            return true;
        }
 
        /// <summary>
        /// Navigate calls this when the page is Completed and AllowForward is set, just before
        /// PageChanged is raised for a Next move.
        /// </summary>
        public virtual void ResetState()
        {
            mAllowForward = false;
            mCompleted = false;
        }
        #endregion

        #region Events interface
        protected void OnActivated()
        {
            if (null != Activated)
                Activated(this);
        }

        /// <summary>
        /// The container raises these in the order Hiding and Hidden on the page it leaves, then
        /// Showing and Shown on the page it shows.
        /// </summary>
        internal void OnShowing()
        {
            if (null != Showing)
                Showing(this);            
        }

        internal void OnShown()
        {
            if (null != Shown)
                Shown(this);
        }   

        internal void OnHiding()
        {
            if (null != Hiding)
                Hiding(this);
        }

        internal void OnHidden()
        {
            if (null != Hidden)
                Hidden(this);
        }   
        #endregion

        #region Helper methods
        /// <summary>
        /// Shows the error icon to the left of the given control, with the message as its tooltip.
        /// </summary>
        protected void SetPageError(Control Parent, string message)
        {
            ErrorProvider.SetIconAlignment(Parent, ErrorIconAlignment.MiddleLeft);
            ErrorProvider.SetError(Parent, message);
        }

        /// <summary>
        /// Setting an empty message makes the ErrorProvider remove the icon for that control.
        /// </summary>
        protected void ClearPageError(Control Parent)
        {
            ErrorProvider.SetError(Parent, "");
        }   
        #endregion
	}

    #region Page Container for Page management
    public delegate void PageChangedHandler(WizardPage OldPage, WizardPage NewPage);
    public delegate void NavigationStateHandler(bool IsFirstPageReached, bool IsLastPageReached, WizardPage CurrentPage);
    public enum NavigationDirection { Previous, Next };

    /// <summary>
    /// Hosts the active page as its child control and moves along the page chain in response to
    /// Navigate.
    /// </summary>
    public class WizardPageContainer : System.Windows.Forms.UserControl
    {
        #region Wizard Page Container Events

        public event NavigationStateHandler NavigationStateChanged;
        public event PageChangedHandler PageChanged;
        public event NavigationStateHandler NavigationStateUpdated;

        #endregion

        #region Data Members

        /// <summary>
        /// Pages in the order they were added, skipped ones included; ActivePage is the one shown,
        /// null until the first Navigate.
        /// </summary>
        List<WizardPage> PageList;
        WizardPage ActivePage;
        /// <summary>
        /// Holds the first page added, so AddPage can tell the first call apart from later ones.
        /// </summary>
        WizardPage AddingPage;

        #endregion

        #region Root Properties
        [Browsable(false)]
        public WizardPage CurrentPage
        {
            get
            {
                return ActivePage;
            }
        }
        #endregion

        public WizardPageContainer()
        {
            InitializeComponent();

            PageList = new List<WizardPage>();

            // Stays hidden until Start is called.
            this.Visible = false;

            RefreshContent();
        }

        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // WizardPageContainer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "WizardPageContainer";
            this.Size = new System.Drawing.Size(534, 214);
            this.Load += new System.EventHandler(this.WizardPageContainer_Load);
            this.ResumeLayout(false);
        }

        #region Page accommodator

        /// <summary>
        /// A Previous move returns when CanGoBack is false. A Next move returns when a next page
        /// exists but CanGoForward is false. On the last page, Next still resets a completed page
        /// and raises PageChanged with a null new page, then returns without changing pages, so
        /// subscribers can treat that as finish. PageChanged is raised before ActivePage changes.
        /// </summary>
        public void Navigate(NavigationDirection Button)
        {
            WizardPage OldPage = ActivePage;
            if (null != ActivePage)
            {
                if (NavigationDirection.Previous == Button)
                {
                    if (!ActivePage.CanGoBack())
                        return;
                    if (null != PageChanged)
                        PageChanged(ActivePage, ActivePage.PreviousPage);
                    ActivePage = ActivePage.PreviousPage;
                }
                else
                {
                    if (ActivePage.HasNextPage() && !ActivePage.CanGoForward())
                        return;
                    if (ActivePage.Completed && ActivePage.AllowForward)
                        ActivePage.ResetState();
                    if (null != PageChanged)
                        PageChanged(ActivePage, ActivePage.NextPage);
                    if (!ActivePage.HasNextPage())
                        return;
                    ActivePage = ActivePage.NextPage;
                }

                // Only the first child is detached, so the active page is expected to be the
                // container's sole control.
                if (Controls.Count > 0)
                {
                    OldPage.OnHiding();
                    Controls[0].Parent = null;
                    OldPage.OnHidden();
                }
            }
            else
            {
                // First call, from Start; throws if no page has been added, and shows the first
                // page even when it is marked skipped.
                ActivePage = PageList[0];
            }

            ActivePage.OnShowing();

            // Setting Parent adds the page to this container's Controls, where the next Navigate
            // finds it as Controls[0].
            ActivePage.Parent = this;
            ActivePage.Dock = DockStyle.Fill;
            ActivePage.OnShown();

            if (ActivePage.NeedsRefresh)
                ActivePage.RefreshContent();

            if (null != NavigationStateChanged)
                NavigationStateChanged(!ActivePage.HasPreviousPage(), !ActivePage.HasNextPage(), ActivePage);
        }

        /// <summary>
        /// Reports the same flags through a separate event without changing pages; it needs an
        /// active page, so calling it before Start with a subscriber attached throws.
        /// </summary>
        public void UpdateNavigationState()
        {
            if (null != NavigationStateUpdated)
                NavigationStateUpdated(!ActivePage.HasPreviousPage(), !ActivePage.HasNextPage(), ActivePage);
        }

        /// <summary>
        /// Pages must be added in display order: adding A, B, C gives indices 0, 1, 2 and links A
        /// to B to C.
        /// </summary>
        public void AddPage(WizardPage Page)
        {
            if (null == AddingPage)
            {
                AddingPage = Page;
                PageList.Add(Page);
                AddingPage.PageIndex = 0;
                // Clears any page left hosted from an earlier run.
                if (Controls.Count > 0)
                    Controls[0].Parent = null;
            }
            else
            {
                WizardPage Prev = PageList[PageList.Count - 1];
                Prev.SetNextPage(Page);
                PageList.Add(Page);
                Page.PageIndex = Prev.PageIndex + 1;
            }
        }

        /// <summary>
        /// Call only after the pages are added, since the Navigate call shows PageList[0].
        /// </summary>
        public void Start()
        {
            this.Visible = true;
            this.Dock = DockStyle.Fill;
            Navigate(NavigationDirection.Next);
        }

        /// <summary>
        /// Counts every added page, skipped ones included.
        /// </summary>
        public int GetPageCount()
        {
            return PageList.Count;
        }

        #endregion

        private void WizardPageContainer_Load(object sender, System.EventArgs e)
        {
        }

        public virtual void RefreshContent()
        {
        }

    }
    #endregion    
}
