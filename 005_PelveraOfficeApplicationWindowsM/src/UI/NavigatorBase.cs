using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Pelvera.Office.Application.UI
{
    /// <summary>
    /// Shows one view at a time in a container panel. Initialize lists the view names in order
    /// in NodeTree (also reached as RegisteredViews); CreateFormView makes a view the first time
    /// it is shown and the view is kept, so going back shows it with its entries. Each change of
    /// view, and each invalidate request, raises ViewActivated so the host can set its banner
    /// and buttons.
    /// </summary>
    public abstract class NavigatorBase
    {
        private readonly Panel container;
        private readonly LinkedList<string> nodeTree = new LinkedList<string>();
        private readonly Dictionary<string, FormView> views = new Dictionary<string, FormView>();
        private LinkedListNode<string> current;
        private FormView currentView;

        protected NavigatorBase(Panel container)
        {
            this.container = container;
        }

        public event EventHandler<ViewActivatedEventArgs> ViewActivated;

        public LinkedList<string> NodeTree
        {
            get { return nodeTree; }
        }

        public LinkedList<string> RegisteredViews
        {
            get { return nodeTree; }
        }

        public bool IsWelcomeViewAttached { get; set; }
        public bool IsDirty { get; set; }

        public string NextViewName
        {
            get { return current == null || current.Next == null ? "" : current.Next.Value; }
        }

        public string PreviousViewName
        {
            get { return current == null || current.Previous == null ? "" : current.Previous.Value; }
        }

        protected abstract void Initialize();

        protected abstract FormView CreateFormView(string viewName);

        /// <summary>Lists the views and shows the first one.</summary>
        public void StartNavigation()
        {
            Initialize();
            Show(nodeTree.First);
        }

        /// <summary>
        /// "next" validates and saves the view, then shows the next one; "back" shows the previous
        /// one, validating first when the view asks for it (ValidateOnBack); "finish" validates and
        /// saves the view and stays on it. False when the step is refused or not possible.
        /// </summary>
        public bool Navigate(string command)
        {
            switch (command)
            {
                case "next":
                    if (current == null || current.Next == null || !ValidateAndSave())
                        return false;
                    Show(current.Next);
                    return true;
                case "back":
                    if (current == null || current.Previous == null)
                        return false;
                    IWizardView flags = currentView as IWizardView;
                    if (flags != null && flags.ValidateOnBack && !currentView.Validate())
                        return false;
                    Show(current.Previous);
                    return true;
                case "finish":
                    return ValidateAndSave();
            }
            return false;
        }

        /// <summary>Whether the shown view lets the user cancel (True when it does not say).</summary>
        public bool CanCancel()
        {
            IWizardView flags = currentView as IWizardView;
            return flags == null || flags.SupportsCancel;
        }

        /// <summary>Raises ViewActivated again for the view, so the host re-reads its flags.</summary>
        public void SendInvalidateRequest(IView view)
        {
            OnViewActivated(view as FormView);
        }

        private bool ValidateAndSave()
        {
            if (currentView == null || !currentView.Validate())
                return false;
            currentView.Save();
            return true;
        }

        private void Show(LinkedListNode<string> node)
        {
            current = node;
            FormView view = null;
            bool created = false;
            if (node != null && !views.TryGetValue(node.Value, out view))
            {
                view = CreateFormView(node.Value);
                if (view != null)
                {
                    views[node.Value] = view;
                    view.Navigator = this;
                    view.Dock = DockStyle.Fill;
                    created = true;
                }
            }
            container.Controls.Clear();
            if (view != null)
                container.Controls.Add(view);
            currentView = view;
            if (created)
                view.Load();
            OnViewActivated(view);
        }

        private void OnViewActivated(FormView view)
        {
            EventHandler<ViewActivatedEventArgs> handler = ViewActivated;
            if (handler != null)
                handler(this, new ViewActivatedEventArgs(view));
        }
    }
}
