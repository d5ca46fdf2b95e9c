using System.Collections;

namespace Pelvera.Office.Application.Logging
{
    public interface IErrorLogWriter
    {
        string ProductName { get; set; }
        string ProductLongName { get; set; }
        string ProductVersion { get; set; }
        string GatewaySignalName { get; set; }
        bool EnableSignaling { get; set; }
        ArrayList LogHeaders { get; set; }
        string ErrorLogPath { get; set; }
        string ErrorLogFile { get; }
        void WriteToLog(params object[] parts);
    }
}
