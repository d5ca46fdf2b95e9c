/*
 * Holds one status text and a completion percentage, both fixed at construction.
 */
using System;

namespace Pelvera.Office.Application.UI
{
    public class ProcessStatusUpdateEventArgs : EventArgs
    {
        /// <summary>
        /// Gives a percentage of 0 when only the text is known.
        /// </summary>
        public ProcessStatusUpdateEventArgs(string statusText) : this(statusText, 0)
        {
        }

        public ProcessStatusUpdateEventArgs(string statusText, int percentageCompleted)
        {
            StatusText = statusText;
            PercentageCompleted = percentageCompleted;
        }

        public string StatusText { get; private set; }
        public int PercentageCompleted { get; private set; }
    }
}
