/*
 * Turns a report into a fixed list of pages of placed text cells, then draws any page onto a
 * bitmap through System.Drawing or onto a PDF page through PDFsharp. The constructor does all the
 * layout at once. NewPage, Line and Row share the current page and the running y position, and
 * Break starts a fresh page before any line that would cross the bottom margin. Footers are added
 * only after every page exists, so each one can state the total. FontFiles becomes PDFsharp's
 * global font resolver on the first Draw call.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using PdfSharp.Drawing;
using PdfSharp.Fonts;

namespace Pelvera.ReportViewer.Manager
{
    /// <summary>
    /// Lays a report out on pages (sizes in points): the title, the report headers and the
    /// evaluation note, then the table with its column names repeated on every page and a page
    /// number at the footer margin. PDF, TIFF and printing all draw these pages.
    /// </summary>
    internal sealed class ReportPages
    {
        /// <summary>
        /// One line of text placed in points from the page's top-left corner; every cell is one
        /// LineHeight tall, so only its width is stored.
        /// </summary>
        internal struct Cell
        {
            public float X, Y, Width;
            public string Text;
            public bool Bold;
        }

        /// <summary>
        /// Each line advances y by 11 points, leaving 3 points between lines of 8-point text.
        /// </summary>
        internal const float FontSize = 8f, LineHeight = 11f;
        internal readonly List<List<Cell>> Pages = new List<List<Cell>>();
        internal readonly float Width, Height;
        /// <summary>
        /// bottom is a y coordinate measured from the top, where content must end; contentWidth is
        /// the space between the left and right margins.
        /// </summary>
        private readonly float left, top, bottom, contentWidth;
        /// <summary>
        /// page and y are the page being filled and the top of its next line; NewPage resets both.
        /// </summary>
        private List<Cell> page;
        private float y;

        /// <summary>Paper name (a page-size name such as "A4" or a paper kind number) to points.</summary>
        internal static SizeF PaperPoints(string paper, bool landscape)
        {
            PdfSharp.PageSize size;
            int rawKind;
            // A number is first named through PaperKind, so "9" becomes "A4" and then goes the
            // same way as a name.
            if (int.TryParse(paper, out rawKind))
                paper = ((PaperKind)rawKind).ToString();
            // The IsDefined check is needed because Enum.TryParse also accepts numeric strings,
            // such as an undefined PaperKind cast back to digits; those, unknown names and
            // Undefined all become Letter.
            if (!Enum.TryParse(paper, true, out size) || !Enum.IsDefined(typeof(PdfSharp.PageSize), size) || size == PdfSharp.PageSize.Undefined)
                size = PdfSharp.PageSize.Letter;
            XSize points = PdfSharp.PageSizeConverter.ToSize(size);
            // Landscape swaps the sides: Letter, 612 by 792 points, becomes 792 by 612.
            return landscape ? new SizeF((float)points.Height, (float)points.Width) : new SizeF((float)points.Width, (float)points.Height);
        }

        /// <summary>Margins are in inches.</summary>
        internal ReportPages(Main report, SizeF paper, float leftMargin, float rightMargin, float topMargin, float bottomMargin, float footerMargin)
        {
            Width = paper.Width;
            Height = paper.Height;
            // 72 points per inch, so a 0.5 inch margin is 36 points.
            left = leftMargin * 72;
            top = topMargin * 72;
            // On Letter (792 high) with a 0.5 inch bottom margin, content ends at y 756.
            bottom = Height - bottomMargin * 72;
            contentWidth = Width - left - rightMargin * 72;
            DataTable table = report.ReportTable();
            // The first page must exist before Line adds cells to it.
            NewPage();
            Line(report.ProductTitle, true);
            foreach (KeyValuePair<string, string> header in report.Headers)
                Line(header.Key + ": " + header.Value, false);
            if (!string.IsNullOrEmpty(report.Note))
                Line(report.Note, true);
            // Leaves one blank line between the header block and the table.
            y += LineHeight;
            // Max avoids dividing by zero when the table has no columns; the name row then adds no
            // cells.
            int columns = Math.Max(1, table.Columns.Count);
            // Letter with half-inch side margins gives a contentWidth of 540, so 6 columns are 90
            // points each.
            float columnWidth = contentWidth / columns;
            string[] names = new string[table.Columns.Count];
            for (int i = 0; i < names.Length; i++)
                names[i] = table.Columns[i].ColumnName;
            // The name row passes no repeatHeader, so a break before it does not print the names
            // twice; data rows pass names, so every later page starts with them.
            Row(names, columnWidth, true, null);
            foreach (DataRow row in table.Rows)
                Row(Main.Texts(row), columnWidth, false, names);
            // Runs after all rows so Pages.Count is final. With a 0.3 inch footer margin on
            // Letter, the footer sits at 792 - 21.6 - 11 = 759.4.
            for (int i = 0; i < Pages.Count; i++)
                Pages[i].Add(new Cell { X = left, Y = Height - footerMargin * 72 - LineHeight, Width = contentWidth, Text = "Page " + (i + 1) + " of " + Pages.Count });
        }

        private void NewPage()
        {
            page = new List<Cell>();
            Pages.Add(page);
            y = top;
        }

        /// <summary>Starts a new page when the line does not fit; repeatHeader is drawn first there.</summary>
        private void Break(string[] repeatHeader)
        {
            // A line fits while its bottom edge stays at or above bottom. An empty page never
            // breaks, so margins with room for less than one line give one line per page instead
            // of empty pages.
            if (y + LineHeight <= bottom || page.Count == 0)
                return;
            NewPage();
            if (repeatHeader != null)
                Row(repeatHeader, contentWidth / Math.Max(1, repeatHeader.Length), true, null);
        }

        private void Line(string text, bool bold)
        {
            Break(null);
            page.Add(new Cell { X = left, Y = y, Width = contentWidth, Text = text, Bold = bold });
            y += LineHeight;
        }

        private void Row(string[] texts, float columnWidth, bool bold, string[] repeatHeader)
        {
            Break(repeatHeader);
            for (int i = 0; i < texts.Length; i++)
                page.Add(new Cell { X = left + i * columnWidth, Y = y, Width = columnWidth - 2, Text = texts[i], Bold = bold });
            y += LineHeight;
        }

        /// <summary>
        /// Draws one page on a white bitmap of dpi dots per inch. Printing draws these bitmaps too:
        /// Mono's printer surface misplaces text drawn on it directly.
        /// </summary>
        internal Bitmap Render(int pageIndex, int dpi)
        {
            // Points times dpi / 72 give pixels: Letter at 150 dpi is 1275 by 1650.
            var bitmap = new Bitmap((int)(Width / 72 * dpi), (int)(Height / 72 * dpi), PixelFormat.Format24bppRgb);
            bitmap.SetResolution(dpi, dpi);
            using (Graphics graphics = Graphics.FromImage(bitmap))
            using (var regular = new Font(FontFamily.GenericSansSerif, FontSize, FontStyle.Regular, GraphicsUnit.World))
            using (var bold = new Font(FontFamily.GenericSansSerif, FontSize, FontStyle.Bold, GraphicsUnit.World))
            using (var format = new StringFormat(StringFormatFlags.NoWrap) { Trimming = StringTrimming.EllipsisCharacter })
            {
                graphics.Clear(Color.White);
                graphics.ScaleTransform(dpi / 72f, dpi / 72f);
                foreach (Cell cell in Pages[pageIndex])
                    graphics.DrawString(cell.Text, cell.Bold ? bold : regular, Brushes.Black, new RectangleF(cell.X, cell.Y, cell.Width, LineHeight), format);
            }
            // The caller owns the returned bitmap and disposes it.
            return bitmap;
        }

        /// <summary>Draws one page on a PDF page.</summary>
        internal void Draw(XGraphics graphics, int pageIndex)
        {
            // Install runs before the first XFont is made, so PDFsharp can resolve the family.
            FontFiles.Install();
            var regular = new XFont(FontFiles.Family, FontSize, XFontStyleEx.Regular);
            var bold = new XFont(FontFiles.Family, FontSize, XFontStyleEx.Bold);
            foreach (Cell cell in Pages[pageIndex])
            {
                var box = new XRect(cell.X, cell.Y, cell.Width, LineHeight);
                graphics.Save();
                // Save and Restore around the clip cut text at the cell edge without carrying the
                // clip over to the next cell.
                graphics.IntersectClip(box);
                graphics.DrawString(cell.Text, cell.Bold ? bold : regular, XBrushes.Black, box, XStringFormats.TopLeft);
                graphics.Restore();
            }
        }
    }

    /// <summary>
    /// Gives PDFsharp its font files: DejaVu Sans (Debian's fonts-dejavu-core) where it is
    /// installed, else Arial from the Windows font folder.
    /// </summary>
    internal sealed class FontFiles : IFontResolver
    {
        internal const string Family = "DejaVu Sans";
        private static readonly object installLock = new object();

        internal static void Install()
        {
            // The lock stops two first calls from both setting the resolver.
            lock (installLock)
                if (GlobalFontSettings.FontResolver == null)
                    GlobalFontSettings.FontResolver = new FontFiles();
        }

        public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
        {
            // Every family maps to two face names, Regular and Bold, ignoring italic; GetFont
            // receives these names.
            return new FontResolverInfo(isBold ? "Bold" : "Regular");
        }

        public byte[] GetFont(string faceName)
        {
            bool bold = faceName == "Bold";
            string[] files =
            {
                Path.Combine("/usr/share/fonts/truetype/dejavu", bold ? "DejaVuSans-Bold.ttf" : "DejaVuSans.ttf"),
                Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), bold ? "arialbd.ttf" : "arial.ttf")
            };
            // The DejaVu path is tried before the Windows fonts folder; null is returned when
            // neither file exists.
            foreach (string file in files)
                if (File.Exists(file))
                    return File.ReadAllBytes(file);
            return null;
        }
    }
}
