using System;

namespace Pelvera.Office.Application.UI
{
    /// <summary>Something that reports the progress of its work through ProcessStatusUpdate.</summary>
    public interface IProcessStatusUpdatable
    {
        event EventHandler<ProcessStatusUpdateEventArgs> ProcessStatusUpdate;
        void OnProcessStatusUpdate(string statusText);
        void OnProcessStatusUpdate(string statusText, int percentageCompleted);
    }
}
