Imports System
Imports System.Data
Imports System.Windows.Forms

''' <summary>
''' Holds report metadata, the field list, page layout, printer and output options. No setter
''' validates its value, and each accepts Nothing.
''' </summary>
Public Class ReportSettings

    ''' <summary>
    ''' This starts as an empty table with no columns.
    ''' </summary>
    Private prReportData As New DataTable

    ''' <summary>
    ''' Every string field except prCompany starts as an empty string, so on a new instance each
    ''' string getter returns an empty string rather than Nothing until a caller sets it.
    ''' </summary>
    Dim prReportName As String = String.Empty
    Dim prReportPath As String = String.Empty
    Dim prAuthor As String = String.Empty
    Dim prSubject As String = String.Empty
    Dim prKeywords As String = String.Empty
    Dim prComments As String = String.Empty
    ''' <summary>
    ''' Unlike the other strings, Company starts as Nothing rather than an empty string.
    ''' </summary>
    Dim prCompany As String
    Dim prFooter As String = String.Empty
    Dim prHeader As String = String.Empty
    Dim prWatermark As String = String.Empty

    ''' <summary>
    ''' FieldNames starts as an empty array, so a new instance can be enumerated without a Nothing
    ''' check.
    ''' </summary>
    Dim prFieldNames() As String = New String() {}
    Dim prOutputFileName As String = String.Empty
    ''' <summary>
    ''' False means portrait.
    ''' </summary>
    Dim prIsLandscape As Boolean = False
    ''' <summary>
    ''' The parameterless Margins sets each side to 100 hundredths of an inch, which is one inch.
    ''' </summary>
    Dim prPageMargins As New Printing.Margins()
    ''' <summary>
    ''' Paper size and source start as objects from their parameterless constructors, and the
    ''' constructor below changes only their RawKind.
    ''' </summary>
    Dim prPaperSize As New Printing.PaperSize()
    Dim prPaperSource As New Printing.PaperSource()
    ''' <summary>
    ''' PrintRange is an enumeration, so this field holds a plain value rather than an object
    ''' reference, and the constructor assigns the starting value.
    ''' </summary>
    Dim prPrintRange As Printing.PrintRange

    Dim prPrinterName As String = ""
    Dim prOutputFolder As String = ""
    Dim prFormat As String = ""
    Dim prFilter As String = ""
    Dim prSortOrder As String = ""
    Dim prGroupBy As String = ""
    Dim prSummaryText As String = ""
    Dim prPrintToFile As Boolean = False


    ''' <summary>
    ''' Field initializers run before this body, so ReportData, FieldNames, the margins, paper size
    ''' and paper source already exist when it starts.
    ''' </summary>
    Sub New()
        prPrintRange = New Printing.PrintRange
        ' Only RawKind is set here, so the paper size name and dimensions keep the values from the
        ' parameterless constructor.
        prPaperSize.RawKind = Printing.PaperKind.Letter
        ' As with the paper size, only RawKind is set here, so the source name keeps its default.
        prPaperSource.RawKind = Printing.PaperSourceKind.AutomaticFeed
        ' The print range defaults to all pages, and the printer name, folder, format, filter,
        ' sort and grouping default to empty strings. Output goes to a printer, not a file, until
        ' PrintToFile is set.
        prPrintRange = Printing.PrintRange.AllPages
        prPrinterName = ""
        prOutputFolder = ""
        prFormat = ""
        prFilter = ""
        prSortOrder = ""
        prGroupBy = ""
        prPrintToFile = False
    End Sub

    ''' <summary>
    ''' ReportCategory and AvilableColumns read and write this same field, so a value set through
    ''' any of the three names reads back through all of them.
    ''' </summary>
    Public Property ReportName() As String
        Get
            Return prReportName
        End Get
        Set(ByVal value As String)
            prReportName = value
        End Set
    End Property

    Public Property OutputFileName() As String
        Get
            Return prOutputFileName
        End Get
        Set(ByVal value As String)
            prOutputFileName = value
        End Set
    End Property

    ''' <summary>
    ''' ReportType, wizardType and ReportNameMOSS all read and write this field, so the four names
    ''' share one value.
    ''' </summary>
    Public Property ReportPath() As String
        Get
            Return prReportPath
        End Get
        Set(ByVal value As String)
            prReportPath = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the given table object itself. If it is set to Nothing, the getter then
    ''' returns Nothing instead of the empty table created at construction.
    ''' </summary>
    Public Property ReportData() As DataTable
        Get
            Return prReportData
        End Get
        Set(ByVal value As DataTable)
            prReportData = value
        End Set
    End Property

    ''' <summary>
    ''' ExportToFiles reads and writes this property, so setting ExportToFiles to "A" makes Author
    ''' return "A".
    ''' </summary>
    Public Property Author() As String
        Get
            Return prAuthor
        End Get
        Set(ByVal value As String)
            prAuthor = value
        End Set
    End Property

    ''' <summary>
    ''' ExportAs is stored here too, so it and Subject always hold the same string.
    ''' </summary>
    Public Property Subject() As String
        Get
            Return prSubject
        End Get
        Set(ByVal value As String)
            prSubject = value
        End Set
    End Property

    ''' <summary>
    ''' PublishToWebPath shares this storage, so the two names always hold the same string.
    ''' </summary>
    Public Property Keywords() As String
        Get
            Return prKeywords
        End Get
        Set(ByVal value As String)
            prKeywords = value
        End Set
    End Property

    ''' <summary>
    ''' PublishAs shares this storage, so the two names always hold the same string.
    ''' </summary>
    Public Property Comments() As String
        Get
            Return prComments
        End Get
        Set(ByVal value As String)
            prComments = value
        End Set
    End Property

    ''' <summary>
    ''' PublishFormat reads this property, so on a new instance it also returns Nothing rather than
    ''' an empty string.
    ''' </summary>
    Public Property Company() As String
        Get
            Return prCompany
        End Get
        Set(ByVal value As String)
            prCompany = value
        End Set
    End Property

    ''' <summary>
    ''' PrintToPrinter shares this storage, so the two names always hold the same string.
    ''' </summary>
    Public Property Footer() As String
        Get
            Return prFooter
        End Get
        Set(ByVal value As String)
            prFooter = value
        End Set
    End Property

    ''' <summary>
    ''' No other property in the class reads or writes Header.
    ''' </summary>
    Public Property Header() As String
        Get
            Return prHeader
        End Get
        Set(ByVal value As String)
            prHeader = value
        End Set
    End Property

    ''' <summary>
    ''' FileNameMask reads and writes this value, so the two names always hold the same string.
    ''' </summary>
    Public Property Watermark() As String
        Get
            Return prWatermark
        End Get
        Set(ByVal value As String)
            prWatermark = value
        End Set
    End Property

    ''' <summary>
    ''' This returns the stored array, not a copy, so changing its elements changes these settings.
    ''' The same holds for ReportData, PageMargins, SelectedPaperSize and SelectedPaperSource.
    ''' </summary>
    Public Property FieldNames() As String()
        Get
            ' A caller that sets this to Nothing gets Nothing back here, so enumerating the result
            ' is then no longer safe without a check.
            Return prFieldNames

        End Get
        Set(ByVal value As String())
            prFieldNames = value
        End Set
    End Property

    ''' <summary>
    ''' No other property maps to this flag, so changing the orientation goes only through this
    ''' name.
    ''' </summary>
    Public Property IsLandscape() As Boolean
        Get
            Return prIsLandscape
        End Get
        Set(ByVal value As Boolean)
            prIsLandscape = value
        End Set
    End Property

    ''' <summary>
    ''' MarginsPaper returns this same Margins object, so edits through either name change one
    ''' object.
    ''' </summary>
    Public Property PageMargins() As Printing.Margins
        Get
            Return prPageMargins
        End Get
        Set(ByVal value As Printing.Margins)
            prPageMargins = value
        End Set
    End Property

    ''' <summary>
    ''' The PaperSize property passes through to this one, so both names share the same object.
    ''' </summary>
    Public Property SelectedPaperSize() As Printing.PaperSize
        Get
            Return prPaperSize
        End Get
        Set(ByVal value As Printing.PaperSize)
            prPaperSize = value
        End Set
    End Property

    ''' <summary>
    ''' The PaperSource property passes through to this one, so both names share the same object.
    ''' </summary>
    Public Property SelectedPaperSource() As Printing.PaperSource
        Get
            Return prPaperSource
        End Get
        Set(ByVal value As Printing.PaperSource)
            prPaperSource = value
        End Set
    End Property

    ''' <summary>
    ''' PrinterRange reads and writes through this property, so the two names hold one value.
    ''' </summary>
    Public Property SelectedPrintRange() As Printing.PrintRange
        Get
            Return prPrintRange
        End Get
        Set(ByVal value As Printing.PrintRange)
            prPrintRange = value
        End Set
    End Property

    ''' <summary>
    ''' EmailSmtpServer is stored in this field as well, so the two names always hold the same
    ''' string.
    ''' </summary>
    Public Property PrinterName() As String
        Get
            Return prPrinterName
        End Get
        Set(ByVal value As String)
            prPrinterName = value
        End Set
    End Property

    ''' <summary>
    ''' MailAttachZipped reads and writes this flag, so setting either one to True makes both return
    ''' True.
    ''' </summary>
    Public Property PrintToFile() As Boolean
        Get
            Return prPrintToFile
        End Get
        Set(ByVal value As Boolean)
            prPrintToFile = value
        End Set
    End Property

    ''' <summary>
    ''' EmailSenderAddress is stored here too, so the two names always hold the same string.
    ''' </summary>
    Public Property OutputFolder() As String
        Get
            Return prOutputFolder
        End Get
        Set(ByVal value As String)
            prOutputFolder = value
        End Set
    End Property

    ''' <summary>
    ''' EmailReportTo, and through it ToMailAddress, store their value here. Setting ToMailAddress
    ''' to "x" therefore makes Format return "x".
    ''' </summary>
    Public Property Format() As String
        Get
            Return prFormat
        End Get
        Set(ByVal value As String)
            prFormat = value
        End Set
    End Property

    ''' <summary>
    ''' EmailSubject, and through it SubjectMail, store their value in this field.
    ''' </summary>
    Public Property Filter() As String
        Get
            Return prFilter
        End Get
        Set(ByVal value As String)
            prFilter = value
        End Set
    End Property

    ''' <summary>
    ''' SortOrder has no other name in the class.
    ''' </summary>
    Public Property SortOrder() As String
        Get
            Return prSortOrder
        End Get
        Set(ByVal value As String)
            prSortOrder = value
        End Set
    End Property

    ''' <summary>
    ''' EmailBody, and through it BodyText, store their value in this field.
    ''' </summary>
    Public Property GroupBy() As String
        Get
            Return prGroupBy
        End Get
        Set(ByVal value As String)
            prGroupBy = value
        End Set
    End Property

    ''' <summary>
    ''' EmailReport reads and writes this value, so the two names always hold the same string.
    ''' </summary>
    Public Property SummaryText() As String
        Get
            Return prSummaryText
        End Get
        Set(ByVal value As String)
            prSummaryText = value
        End Set
    End Property

    ' The names the pages and dialogs use for the settings above.
    Public Property ExportToFiles() As String
        Get
            ' Going through the Author property rather than the field means any future logic in
            ' Author also applies here.
            Return Author
        End Get
        Set(ByVal value As String)
            Author = value
        End Set
    End Property
    Public Property ExportAs() As String
        Get
            Return Subject
        End Get
        Set(ByVal value As String)
            Subject = value
        End Set
    End Property
    ''' <summary>
    ''' Reading this on a new instance returns the empty string that prKeywords starts with.
    ''' </summary>
    Public Property PublishToWebPath() As String
        Get
            Return Keywords
        End Get
        Set(ByVal value As String)
            Keywords = value
        End Set
    End Property
    Public Property PublishAs() As String
        Get
            Return Comments
        End Get
        Set(ByVal value As String)
            Comments = value
        End Set
    End Property
    Public Property PublishFormat() As String
        Get
            ' This passes through Company, so it starts as Nothing, unlike the other string names
            ' in this group.
            Return Company
        End Get
        Set(ByVal value As String)
            Company = value
        End Set
    End Property
    Public Property PrintToPrinter() As String
        Get
            Return Footer
        End Get
        Set(ByVal value As String)
            Footer = value
        End Set
    End Property
    Public Property FileNameMask() As String
        Get
            Return Watermark
        End Get
        Set(ByVal value As String)
            Watermark = value
        End Set
    End Property
    Public Property EmailSmtpServer() As String
        Get
            ' This shares storage with PrinterName, so its starting value is the empty string from
            ' prPrinterName.
            Return PrinterName
        End Get
        Set(ByVal value As String)
            PrinterName = value
        End Set
    End Property
    Public Property EmailSenderAddress() As String
        Get
            Return OutputFolder
        End Get
        Set(ByVal value As String)
            OutputFolder = value
        End Set
    End Property
    Public Property EmailReportTo() As String
        Get
            Return Format
        End Get
        Set(ByVal value As String)
            Format = value
        End Set
    End Property
    ''' <summary>
    ''' This is an alias of an alias: a get goes to EmailReportTo, which reads Format, so the
    ''' two-step chain ends in prFormat.
    ''' </summary>
    Public Property ToMailAddress() As String
        Get
            Return EmailReportTo
        End Get
        Set(ByVal value As String)
            EmailReportTo = value
        End Set
    End Property
    Public Property EmailSubject() As String
        Get
            Return Filter
        End Get
        Set(ByVal value As String)
            Filter = value
        End Set
    End Property
    ''' <summary>
    ''' A set here assigns EmailSubject, which assigns Filter. SubjectMail, EmailSubject and Filter
    ''' then all return the same string.
    ''' </summary>
    Public Property SubjectMail() As String
        Get
            Return EmailSubject
        End Get
        Set(ByVal value As String)
            EmailSubject = value
        End Set
    End Property
    Public Property EmailBody() As String
        Get
            Return GroupBy
        End Get
        Set(ByVal value As String)
            GroupBy = value
        End Set
    End Property
    ''' <summary>
    ''' The chain is BodyText to EmailBody to GroupBy, so all three share prGroupBy.
    ''' </summary>
    Public Property BodyText() As String
        Get
            Return EmailBody
        End Get
        Set(ByVal value As String)
            EmailBody = value
        End Set
    End Property
    Public Property EmailReport() As String
        Get
            Return SummaryText
        End Get
        Set(ByVal value As String)
            SummaryText = value
        End Set
    End Property
    ''' <summary>
    ''' Because this maps to PrintToFile, it starts as False, the value the constructor gives that
    ''' flag.
    ''' </summary>
    Public Property MailAttachZipped() As Boolean
        Get
            Return PrintToFile
        End Get
        Set(ByVal value As Boolean)
            PrintToFile = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored object, so changing, for example, its Left value also changes
    ''' what PageMargins returns.
    ''' </summary>
    Public Property MarginsPaper() As Printing.Margins
        Get
            Return PageMargins
        End Get
        Set(ByVal value As Printing.Margins)
            PageMargins = value
        End Set
    End Property
    Public Property PaperSize() As Printing.PaperSize
        Get
            Return SelectedPaperSize
        End Get
        Set(ByVal value As Printing.PaperSize)
            SelectedPaperSize = value
        End Set
    End Property
    Public Property PaperSource() As Printing.PaperSource
        Get
            Return SelectedPaperSource
        End Get
        Set(ByVal value As Printing.PaperSource)
            SelectedPaperSource = value
        End Set
    End Property
    Public Property PrinterRange() As Printing.PrintRange
        Get
            Return SelectedPrintRange
        End Get
        Set(ByVal value As Printing.PrintRange)
            SelectedPrintRange = value
        End Set
    End Property
    ''' <summary>
    ''' AvilableColumns below maps to ReportName as well, so ReportCategory, AvilableColumns and
    ''' ReportName form one shared value.
    ''' </summary>
    Public Property ReportCategory() As String
        Get
            Return ReportName
        End Get
        Set(ByVal value As String)
            ReportName = value
        End Set
    End Property
    Public Property AvilableColumns() As String
        Get
            Return ReportName
        End Get
        Set(ByVal value As String)
            ReportName = value
        End Set
    End Property
    ''' <summary>
    ''' The three properties from here on all map to ReportPath, so setting any one of them replaces
    ''' the value the others return.
    ''' </summary>
    Public Property ReportType() As String
        Get
            Return ReportPath
        End Get
        Set(ByVal value As String)
            ReportPath = value
        End Set
    End Property
    Public Property wizardType() As String
        Get
            Return ReportPath
        End Get
        Set(ByVal value As String)
            ReportPath = value
        End Set
    End Property
    Public Property ReportNameMOSS() As String
        Get
            Return ReportPath
        End Get
        Set(ByVal value As String)
            ReportPath = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the settings above, this is a public field with its own storage that no other member
    ''' reads. It starts as an empty string from its initializer.
    ''' </summary>
    Public EmailCarbonCopyReportTo As String = ""
    ''' <summary>
    ''' This has no initializer, so it starts as False, the default for a Boolean, and no other
    ''' member of the class reads it.
    ''' </summary>
    Public IncludeDashboardImageInMail As Boolean

End Class
