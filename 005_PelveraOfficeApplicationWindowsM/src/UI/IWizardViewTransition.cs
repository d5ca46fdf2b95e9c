namespace Pelvera.Office.Application.UI
{
    /// <summary>
    /// A wizard view: its button flags (reached under either name, IWizardView or this one) and
    /// its check and save, which FormView already implements.
    /// </summary>
    public interface IWizardViewTransition : IWizardView, IView
    {
    }
}
