namespace Pelvera.Office.Application.UI
{
    /// <summary>A view that a navigator shows: its name, and the check and the save run when the user leaves it.</summary>
    public interface IView
    {
        string ViewName { get; }
        bool Validate();
        void Save();
    }
}
