Imports System.Data
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports NPOI.HSSF.UserModel
Imports Pelvera.ReportViewer.Manager

Public Class ReportViewerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the system temp path because of the fresh GUID, and
    ''' Dispose deletes it. xUnit builds a new instance of this class for every test and disposes it
    ''' afterwards.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "ReportViewerTests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' No test creates this folder. Exports that pass True as the fourth argument succeed without
    ''' it, while ExportFailsForAMissingFolderAndForAccess shows that passing False for a missing
    ''' folder fails.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(root, "Task\1")

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes everything the exports wrote. The error log goes to the
        ' temp path itself, outside root, so it is not removed here.
        If Directory.Exists(root) Then Directory.Delete(root, True)
    End Sub

    ' Built as 003's ExportReport2 builds it: headers, the data table, LoadReportViewer, then Export.
    Private Shared Function NewReport(isEvaluation As Boolean, limit As Integer, rows As Integer) As Main
        ' isEvaluation and limit go straight through. The evaluation note text is the string that
        ' EvaluationKeepsTheRowLimitAndNote later looks for in the CSV.
        Dim report As New Main("Fabrikam's Admin Report Kit for SharePoint 2007", "4.1", "ARKSP2007", Path.GetTempPath(), "ErrorLog.txt", isEvaluation, "Evaluation copy: first rows only", limit, False, False, False, False)
        report.AddReportHeader("Report Name", "Site Summary")
        ' The record count comes from rows, so with 3 rows the CSV line reads "Number of
        ' records,3".
        report.AddReportHeader("Number of records", rows.ToString())
        Dim table As New DataTable()
        table.Columns.Add("Site", GetType(String))
        table.Columns.Add("Items", GetType(Integer))
        For i As Integer = 1 To rows
            ' Row 2 gets a name containing a comma, to test CSV quoting. Items is i * 10, so row 2
            ' gives 20, row 3 gives 30, and the last of 150 rows is "Site150" with 1500.
            table.Rows.Add(If(i = 2, "Sales, East", "Site" & i), i * 10)
        Next
        report.CreateReportUsingDataTable(table)
        report.LoadReportViewer()
        Return report
    End Function

    <Fact>
    Public Sub HtmlAndCsvHoldHeadersAndRows()
        Dim report As Main = NewReport(False, 0, 3)
        ' Both exports use the same base name in the same folder; only the extension tells the two
        ' files apart.
        Assert.True(report.Export(folder, "Site-Site Summary", "html", True, ""))
        Assert.True(report.Export(folder, "Site-Site Summary", "csv", True, ""))

        Dim html As String = File.ReadAllText(Path.Combine(folder, "Site-Site Summary.html"))
        Assert.Contains("<th align=""left"">Report Name</th><td>Site Summary</td>", html)
        Assert.Contains("<th>Site</th><th>Items</th>", html)
        ' In HTML the comma stays unquoted. Only the CSV wraps "Sales, East" in quotes.
        Assert.Contains("<tr><td>Sales, East</td><td>20</td></tr>", html)
        Assert.Contains("<td>Site3</td><td>30</td>", html)

        Dim csv As String() = File.ReadAllLines(Path.Combine(folder, "Site-Site Summary.csv"))
        ' The expected CSV has each header as name,value, then one blank line, the column names
        ' and the three data rows, seven lines in all. Only the field containing a comma is
        ' quoted.
        Assert.Equal(New String() {"Report Name,Site Summary", "Number of records,3", "", "Site,Items", "Site1,10", """Sales, East"",20", "Site3,30"}, csv)
    End Sub

    <Fact>
    Public Sub XlsOpensWithHeadersAndRows()
        Dim report As Main = NewReport(False, 0, 3)
        Assert.True(report.Export(folder, "report", "xls", True, ""))
        Using stream As FileStream = File.OpenRead(Path.Combine(folder, "report.xls"))
            ' The sheet layout mirrors the CSV. Rows 0 and 1 are headers, row 2 is blank, row 3
            ' holds the column names and rows 4 to 6 hold the data. So row 5 is "Sales, East", and
            ' row 6, column 1 is 30, stored as a number.
            Dim sheet = New HSSFWorkbook(stream).GetSheetAt(0)
            Assert.Equal("Report Name", sheet.GetRow(0).GetCell(0).StringCellValue)
            Assert.Equal("Site Summary", sheet.GetRow(0).GetCell(1).StringCellValue)
            Assert.Equal("Items", sheet.GetRow(3).GetCell(1).StringCellValue)
            Assert.Equal("Sales, East", sheet.GetRow(5).GetCell(0).StringCellValue)
            Assert.Equal(30.0, sheet.GetRow(6).GetCell(1).NumericCellValue)
        End Using
    End Sub

    <Fact>
    Public Sub PdfHoldsHeadersAndRowsOnEveryPage()
        ' 150 rows are enough to spill over three pages; the assertions below fix that count.
        Dim report As Main = NewReport(False, 0, 150)
        ' 001's publish form passes the format in capitals and reads back "<name>.PDF".
        Assert.True(report.Export(folder, "report", "PDF", True, ""))
        Using pdf = UglyToad.PdfPig.PdfDocument.Open(Path.Combine(folder, "report.PDF"))
            Dim pages = pdf.GetPages().Select(Function(p) p.Text).ToList()
            Assert.Equal(3, pages.Count)
            ' The report headers appear only on page 1. Later pages repeat the column heading,
            ' which PdfPig's page text shows run together as "SiteItems".
            Assert.Contains("Report Name: Site Summary", pages(0))
            Assert.Contains("Sales, East", pages(0))
            Assert.Contains("SiteItems", pages(1))
            Assert.Contains("Site150", pages(2))
            Assert.Contains("Page 3 of 3", pages(2))
        End Using
        ' A compressed stream must inflate through its zlib checksum, which Ghostscript checks.
        Dim bytes As Byte() = File.ReadAllBytes(Path.Combine(folder, "report.PDF"))
        ' The regex captures each stream dictionary that names FlateDecode. The end of the match
        ' is the first byte of the stream data. Match.Index and Length are used as byte offsets
        ' below, which needs a decoding that maps one byte to one character.
        For Each match As Match In Regex.Matches(System.Text.Encoding.GetEncoding(28591).GetString(bytes), "<<([^>]*/FlateDecode[^>]*)>>\r?\nstream\r?\n")
            ' The stream length is read from the direct /Length entry of the captured dictionary.
            Dim length As Integer = CInt(Regex.Match(match.Groups(1).Value, "/Length (\d+)").Groups(1).Value)
            ' The MemoryStream covers exactly the stream's bytes. Reading the inflater to the end
            ' makes it check the zlib trailer, and a bad checksum throws and fails the test.
            Using inflater As New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(New MemoryStream(bytes, match.Index + match.Length, length))
                inflater.CopyTo(Stream.Null)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TiffHasOneInkedPagePerReportPage()
        Dim report As Main = NewReport(False, 0, 150)
        Assert.True(report.Export(folder, "report", "tiff", True, ""))
        Using stream As FileStream = File.OpenRead(Path.Combine(folder, "report.tiff")), image As New Bitmap(stream)
            ' There is one TIFF frame per PDF page: 3 for 150 rows.
            Assert.Equal(3, image.GetFrameCount(FrameDimension.Page))
            Assert.Equal(1275, image.Width)
            ' The title starts at the half-inch margin: dark pixels on its line, none above it.
            Dim ink = Function(top As Integer) Enumerable.Range(75, 300).Any(Function(x) Enumerable.Range(top, 15).Any(Function(y) image.GetPixel(x, y).GetBrightness() < 0.5))
            Assert.True(ink(76))
            ' The band at rows 40 to 54 must be blank while the band at 76 to 90 has ink. This
            ' pins the title's top edge between the two.
            Assert.False(ink(40))
        End Using
    End Sub

    <Fact>
    Public Sub EvaluationKeepsTheRowLimitAndNote()
        ' With the evaluation flag and a limit of 2 over 5 rows, only Site1 and "Sales, East" may
        ' appear, along with the note.
        Dim report As Main = NewReport(True, 2, 5)
        Assert.True(report.Export(folder, "report", "csv", True, ""))
        Dim csv As String = File.ReadAllText(Path.Combine(folder, "report.csv"))
        Assert.Contains("Evaluation copy: first rows only", csv)
        Assert.Contains("""Sales, East"",20", csv)
        Assert.DoesNotContain("Site3", csv)
    End Sub

    <Fact>
    Public Sub ExportFailsForAMissingFolderAndForAccess()
        Dim report As Main = NewReport(False, 0, 3)
        ' 001's publish form makes its folder itself and passes False.
        Assert.False(report.Export(Path.Combine(folder, "missing"), "report", "csv", False, ""))
        Assert.False(File.Exists(Path.Combine(folder, "missing", "report.csv")))
        ' The MDB format with a table name also returns False and leaves no file behind.
        Assert.False(report.Export(folder, "report", "MDB", True, "tbl_Site Summary"))
        Assert.False(File.Exists(Path.Combine(folder, "report.MDB")))
    End Sub

End Class
