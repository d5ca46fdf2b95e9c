namespace Pelvera.Office.Application.Logging
{
    /// <summary>How the log file is named and rolled.</summary>
    public enum LogFileType
    {
        /// <summary>One text file that all runs append to.</summary>
        LogFile = 0,
        /// <summary>A new text file each day.</summary>
        OnePerDay = 1,
        /// <summary>A new text file each month.</summary>
        MonthlyLog = 2,
        /// <summary>One XML file of entries.</summary>
        Xml = 3,
    }
}
