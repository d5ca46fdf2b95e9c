namespace Pelvera.Office.Application.UI
{
    /// <summary>Which wizard buttons a view offers, and whether going back checks the view first.</summary>
    public interface IWizardView
    {
        bool SupportsBack { get; }
        bool SupportsCancel { get; }
        bool SupportsFinish { get; }
        bool SupportsNext { get; }
        bool ValidateOnBack { get; }
    }
}
