// Stand-in for the SharePoint (STS) usage-log parser, which is not to be had here. It reads the
// usage log files (*.log) in the folder that the environment variable STS_USAGE_LOG_DIR names:
// one hit a line, tab-separated "yyyy-MM-dd HH:mm:ss", web URL, page URL, user. A web's hits are
// the lines that name its URL exactly. Category 0 counts hits by page, 1 by user. "Current" covers
// the last 31 days: one row a web and page or user, with dayN the hits N-1 days before its last
// access; "Old" covers the hits before, one row a web and page or user, with Month1 the hits of
// the latest month found and MonthN those N-1 months before. Rows come newest last access first.
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;

namespace STSLogParser
{
    public class LogParser
    {
        public DataTable GetUsageData(int category, string period, string siteUrl)
        {
            var dir = Environment.GetEnvironmentVariable("STS_USAGE_LOG_DIR");
            var monthStart = DateTime.Now.Date.AddDays(-30);
            var hits = (string.IsNullOrEmpty(dir) || !Directory.Exists(dir) ? new string[0] : Directory.GetFiles(dir, "*.log"))
                .SelectMany(File.ReadAllLines).Select(l => l.Split('\t')).Where(f => f.Length >= 4)
                .Select(f => new { Time = DateTime.ParseExact(f[0], "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), Web = f[1], Key = category == 1 ? f[3] : f[2] })
                .Where(h => string.Equals(h.Web, siteUrl, StringComparison.OrdinalIgnoreCase))
                .Where(h => period == "Old" ? h.Time < monthStart : h.Time >= monthStart).OrderByDescending(h => h.Time).ToList();
            var table = new DataTable();
            table.Columns.Add("Web URL");
            table.Columns.Add(category == 1 ? "User" : "Page URL");
            table.Columns.Add("Last Accessed Date");
            table.Columns.Add("Total Hits", typeof(int));
            if (period == "Old")
            {
                var latest = hits.Count == 0 ? monthStart : hits.Max(h => h.Time);
                int Months(DateTime t) => (latest.Year - t.Year) * 12 + latest.Month - t.Month + 1;
                int count = hits.Count == 0 ? 0 : hits.Max(h => Months(h.Time));
                for (int i = 1; i <= count; i++)
                    table.Columns.Add("Month" + i, typeof(int));
                foreach (var g in hits.GroupBy(h => new { h.Web, h.Key }))
                {
                    var row = table.NewRow();
                    row[0] = g.Key.Web; row[1] = g.Key.Key; row[3] = g.Count();
                    row[2] = g.Max(h => h.Time).ToString("M/d/yyyy", CultureInfo.InvariantCulture);
                    for (int i = 1; i <= count; i++)
                        row["Month" + i] = g.Count(h => Months(h.Time) == i);
                    table.Rows.Add(row);
                }
            }
            else
            {
                for (int i = 1; i <= 31; i++)
                    table.Columns.Add("day" + i, typeof(int));
                foreach (var g in hits.GroupBy(h => new { h.Web, h.Key }))
                {
                    var last = g.Max(h => h.Time).Date;
                    var row = table.NewRow();
                    row[0] = g.Key.Web; row[1] = g.Key.Key; row[3] = g.Count();
                    row[2] = last.ToString("M/d/yyyy", CultureInfo.InvariantCulture);
                    for (int i = 1; i <= 31; i++)
                        row["day" + i] = g.Count(h => h.Time.Date == last.AddDays(1 - i));
                    table.Rows.Add(row);
                }
            }
            return table;
        }
    }
}
