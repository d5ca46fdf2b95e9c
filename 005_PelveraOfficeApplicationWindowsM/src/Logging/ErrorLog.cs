using System;
using System.Collections;
using System.IO;
using System.Text;
using System.Xml;

namespace Pelvera.Office.Application.Logging
{
    /// <summary>
    /// The error log. The writer created last is the active one that every part writes through.
    /// Each entry holds the time, the source, the method and the message (and any further parts);
    /// a new file starts with the product and the log headers.
    /// </summary>
    public abstract class ErrorLog : IErrorLogWriter
    {
        private static ErrorLog activeWriter;
        private static readonly object fileLock = new object();

        public static ErrorLog ActiveErrorLogWriter
        {
            get
            {
                if (activeWriter == null)
                    activeWriter = new FileErrorLog(LogFileType.LogFile);
                return activeWriter;
            }
        }

        public static IErrorLogWriter CreateErrorLogWriter(LogFileType kind)
        {
            activeWriter = new FileErrorLog(kind);
            return activeWriter;
        }

        public string ProductName { get; set; }
        public string ProductLongName { get; set; }
        public string ProductVersion { get; set; }
        public string GatewaySignalName { get; set; }
        public bool EnableSignaling { get; set; }
        public ArrayList LogHeaders { get; set; }
        public string ErrorLogPath { get; set; }

        /// <summary>The file name of the current log under <see cref="ErrorLogPath"/>.</summary>
        public abstract string ErrorLogFile { get; }

        protected abstract bool IsXml { get; }

        /// <summary>The full path written to, or null when no folder is set.</summary>
        protected virtual string CurrentFilePath
        {
            get { return string.IsNullOrEmpty(ErrorLogPath) ? null : Path.Combine(ErrorLogPath, ErrorLogFile); }
        }

        public void WriteToLog(params object[] parts)
        {
            string path = CurrentFilePath;
            if (path == null)
                return;
            try
            {
                lock (fileLock)
                {
                    string folder = Path.GetDirectoryName(path);
                    if (!string.IsNullOrEmpty(folder))
                        Directory.CreateDirectory(folder);
                    if (IsXml)
                        WriteXmlEntry(path, parts);
                    else
                        WriteTextEntry(path, parts);
                }
            }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
        }

        private static string Part(object[] parts, int index)
        {
            if (parts == null || index >= parts.Length || parts[index] == null)
                return "";
            Exception ex = parts[index] as Exception;
            return ex != null ? ex.ToString() : parts[index].ToString();
        }

        private static string Rest(object[] parts, int from)
        {
            var rest = new StringBuilder();
            for (int i = from; parts != null && i < parts.Length; i++)
            {
                if (rest.Length > 0) rest.Append(" | ");
                rest.Append(Part(parts, i));
            }
            return rest.ToString();
        }

        private void WriteTextEntry(string path, object[] parts)
        {
            bool isNew = !File.Exists(path);
            using (var writer = new StreamWriter(path, true, Encoding.UTF8))
            {
                if (isNew)
                {
                    writer.WriteLine("{0} {1}", ProductLongName ?? ProductName, ProductVersion);
                    writer.WriteLine("Log started: {0:yyyy-MM-dd HH:mm:ss} on {1}", DateTime.Now, Environment.MachineName);
                    if (LogHeaders != null)
                        foreach (object header in LogHeaders)
                        {
                            var logHeader = header as LogHeader;
                            if (logHeader != null)
                                writer.WriteLine("{0}: {1}", logHeader.Caption, logHeader.Value);
                        }
                    writer.WriteLine(new string('-', 60));
                }
                string line = string.Format("{0:yyyy-MM-dd HH:mm:ss}\t{1}\t{2}\t{3}", DateTime.Now, Part(parts, 0), Part(parts, 1), Rest(parts, 2));
                writer.WriteLine(line);
            }
        }

        private void WriteXmlEntry(string path, object[] parts)
        {
            var document = new XmlDocument();
            if (File.Exists(path))
                document.Load(path);
            else
            {
                XmlElement log = document.CreateElement("ErrorLog");
                log.SetAttribute("Product", ProductLongName ?? ProductName ?? "");
                log.SetAttribute("Version", ProductVersion ?? "");
                log.SetAttribute("Started", DateTime.Now.ToString("s"));
                log.SetAttribute("Machine", Environment.MachineName);
                document.AppendChild(log);
                XmlElement headers = document.CreateElement("Headers");
                log.AppendChild(headers);
                if (LogHeaders != null)
                    foreach (object header in LogHeaders)
                    {
                        var logHeader = header as LogHeader;
                        if (logHeader == null) continue;
                        XmlElement element = document.CreateElement("Header");
                        element.SetAttribute("Caption", logHeader.Caption);
                        element.SetAttribute("Value", logHeader.Value);
                        headers.AppendChild(element);
                    }
            }
            XmlElement entry = document.CreateElement("Entry");
            entry.SetAttribute("Time", DateTime.Now.ToString("s"));
            entry.SetAttribute("Source", Part(parts, 0));
            entry.SetAttribute("Method", Part(parts, 1));
            entry.InnerText = Rest(parts, 2);
            document.DocumentElement.AppendChild(entry);
            document.Save(path);
        }

        private sealed class FileErrorLog : ErrorLog
        {
            private readonly LogFileType kind;

            public FileErrorLog(LogFileType kind)
            {
                this.kind = kind;
            }

            protected override bool IsXml { get { return kind == LogFileType.Xml; } }

            public override string ErrorLogFile
            {
                get
                {
                    string name = (ProductName ?? "") + "ErrorLog";
                    switch (kind)
                    {
                        case LogFileType.OnePerDay: return name + DateTime.Now.ToString("_yyyyMMdd") + ".txt";
                        case LogFileType.MonthlyLog: return name + DateTime.Now.ToString("_yyyyMM") + ".txt";
                        case LogFileType.Xml: return name + ".xml";
                        default: return name + ".txt";
                    }
                }
            }
        }
    }

    /// <summary>A text log written to one given file.</summary>
    public class ApplicationFileLogWriter : ErrorLog
    {
        private readonly string filePath;

        public ApplicationFileLogWriter(string filePath, string productLongName, bool makeActive = false)
        {
            this.filePath = filePath;
            ProductLongName = productLongName;
            ErrorLogPath = Path.GetDirectoryName(filePath);
        }

        protected override bool IsXml { get { return false; } }

        public override string ErrorLogFile { get { return Path.GetFileName(filePath); } }

        protected override string CurrentFilePath { get { return filePath; } }
    }
}
