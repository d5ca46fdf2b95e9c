// Stand-in for the IIS Logging Utility COM object (logscrpt.dll, interop namespace IISLog), which
// is not to be had here. It reads W3C extended log files: "#Fields:" names the columns, other "#"
// lines are skipped, and each record's values are split at spaces; "-" reads as empty (null).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace IISLog
{
    public enum IOMode { ForReading = 1, ForWriting = 2 }

    public class LogScriptingClass
    {
        StreamReader reader;
        string[] fields = new string[0];
        Dictionary<string, string> record = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public bool AtEndOfLog { get; private set; } = true;

        public void OpenLogFile(string fileName, IOMode ioMode, string serviceName, int serviceInstance, string outputLogFileFormat)
        {
            CloseLogFiles(ioMode);
            reader = new StreamReader(fileName);
            AtEndOfLog = false;
        }

        public void ReadLogRecord()
        {
            record.Clear();
            string line;
            while (reader != null && (line = reader.ReadLine()) != null)
            {
                line = line.Trim();
                if (line.StartsWith("#Fields:", StringComparison.OrdinalIgnoreCase))
                    fields = line.Substring(8).Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (line.Length == 0 || line.StartsWith("#"))
                    continue;
                var values = line.Split(' ');
                for (int i = 0; i < fields.Length && i < values.Length; i++)
                    record[fields[i]] = values[i] == "-" ? null : values[i];
                return;
            }
            AtEndOfLog = true;
        }

        public void CloseLogFiles(IOMode ioMode)
        {
            reader?.Dispose();
            reader = null;
            AtEndOfLog = true;
        }

        string Field(string name) => record.TryGetValue(name, out var v) ? v : null;

        /// <summary>The record's date and time, which W3C logs write in UTC.</summary>
        public DateTime DateTime => DateTime.SpecifyKind(DateTime.Parse(Field("date") + " " + Field("time"), CultureInfo.InvariantCulture), DateTimeKind.Utc);
        public string ClientIP => Field("c-ip");
        public string UserName => Field("cs-username");
        public string ServerName => Field("s-computername");
        public string URIStem => Field("cs-uri-stem");
        public string URIQuery => Field("cs-uri-query");
        public string ProtocolStatus => Field("sc-status");
    }
}
