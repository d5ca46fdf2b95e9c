/*
 * Carries a process name and start object, fixed in the constructor, to each ProcessStart handler.
 */
using System;

namespace Pelvera.Office.Application.UI
{
    /// <summary>The name and the start object given to ProcessStatusUpdater.StartProcess.</summary>
    public class ProcessStartEventArgs : EventArgs
    {
        public ProcessStartEventArgs(string processName, object processStartInfo)
        {
            ProcessName = processName;
            ProcessStartInfo = processStartInfo;
        }

        public string ProcessName { get; private set; }
        /// <summary>
        /// Null when StartProcess gets no start object.
        /// </summary>
        public object ProcessStartInfo { get; private set; }
    }
}
