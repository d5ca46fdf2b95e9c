namespace Pelvera.Office.Application.Text
{
    public static class StringFormat
    {
        /// <summary>The value as a SQL string literal: in single quotes, inner quotes doubled.</summary>
        public static string Quotes(object value)
        {
            return "'" + (value == null ? "" : value.ToString()).Replace("'", "''") + "'";
        }
    }
}
