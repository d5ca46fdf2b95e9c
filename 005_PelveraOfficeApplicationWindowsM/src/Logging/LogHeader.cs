namespace Pelvera.Office.Application.Logging
{
    /// <summary>A caption and value written at the top of each new log file.</summary>
    public class LogHeader
    {
        public LogHeader(string caption, object value)
        {
            Caption = caption;
            Value = value == null ? "" : value.ToString();
        }

        public string Caption { get; private set; }
        public string Value { get; private set; }
    }
}
