' The custom reports' state of the main program: the wizard data that 009's custom-report pages
' keep in ReportWizard.ReportWindow.DefaultOptions, and their flags in ReportWizard.DatabaseManager.
Namespace Global.AppGlobals

    Partial Public Class Tasks
        Public Shared ReadOnly oWizardDataASP As New CustomReportData
        Public Shared ReadOnly ReportSelection As CustomReportData = oWizardDataASP
    End Class

    ''' <summary>One custom report as the wizard edits it (009 ReportOptions under the names of 001).</summary>
    Public Class CustomReportData
        Private ReadOnly Property Options() As ReportWizard.ReportOptions
            Get
                Return ReportWizard.ReportWindow.DefaultOptions
            End Get
        End Property
        Public Property CustomReportName() As String
            Get
                Return Options.DefaultCRTitle
            End Get
            Set(ByVal value As String)
                Options.DefaultCRTitle = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return Options.DefaultCRDescription
            End Get
            Set(ByVal value As String)
                Options.DefaultCRDescription = value
            End Set
        End Property
        Public Property ReportName() As String
            Get
                Return Options.DefaultCRSource
            End Get
            Set(ByVal value As String)
                Options.DefaultCRSource = value
            End Set
        End Property
        ''' <summary>The scope of the source report, which picks its fields.</summary>
        Public Property Template() As String
            Get
                Return Options.ReportType
            End Get
            Set(ByVal value As String)
                Options.ReportType = value
            End Set
        End Property
        Public Property SelectedFields() As String
            Get
                Return Options.DefaultCRFields
            End Get
            Set(ByVal value As String)
                Options.DefaultCRFields = value
            End Set
        End Property
        Public Property Criteria() As String
            Get
                Return Options.DefaultCRCriteria
            End Get
            Set(ByVal value As String)
                Options.DefaultCRCriteria = value
            End Set
        End Property
        Public Sub SetCustomReportName(ByVal name As String)
            CustomReportName = name
        End Sub
        Public Function GetCustomReportName() As String
            Return CustomReportName
        End Function
        Public Sub SelectReportName(ByVal name As String)
            ReportName = name
            Template = ReportWizard.ReportManager.GetReportScope(name)
        End Sub
    End Class

    Partial Public Class AppInfo
        ''' <summary>The wizard changed the report's data (009's export flag).</summary>
        Public Shared Property IsUpdateConfirmed() As Boolean
            Get
                Return ReportWizard.DatabaseManager.IsExportLoaded
            End Get
            Set(ByVal value As Boolean)
                ReportWizard.DatabaseManager.IsExportLoaded = value
            End Set
        End Property
        ''' <summary>The wizard changed the report's criteria (009's publish flag).</summary>
        Public Shared Property IsUpdateAllowed() As Boolean
            Get
                Return ReportWizard.DatabaseManager.IsPublishLoaded
            End Get
            Set(ByVal value As Boolean)
                ReportWizard.DatabaseManager.IsPublishLoaded = value
            End Set
        End Property
        ''' <summary>The field page keeps its lists (009's task flag); each wizard run clears it.</summary>
        Public Shared Property IsWizardDataChanged() As Boolean
            Get
                Return ReportWizard.DatabaseManager.IsTaskSaved
            End Get
            Set(ByVal value As Boolean)
                ReportWizard.DatabaseManager.IsTaskSaved = value
            End Set
        End Property
        ''' <summary>True when CustomReportSettings.xml already holds a custom report of this name.</summary>
        Public Shared Function NameAlreadyExists(ByVal name As String) As Boolean
            Return ReportWizard.DatabaseManager.IsTemplateAlreadyExists2(name)
        End Function
        Public Shared Function IsValidCustomReportName(ByVal name As String) As Boolean
            Return NameAlreadyExists(name)
        End Function
    End Class

    Partial Public Class AppState
        ''' <summary>The source report of a custom report; a standard report's name stays as it is.</summary>
        Public Shared Function GetReportNameFromCustomReport(ByVal name As String) As String
            Dim source As String = ""
            ReportWizard.DatabaseManager.GetCustomReportSettings2(name, source, "", "")
            Return If(source = "", name, source)
        End Function
    End Class

    ''' <summary>The page the wizard host shows, as the wizard form asks it: its name and its check.</summary>
    Public Class WizardPageView
        Inherits Control
        Private ReadOnly _page As UiFramework.WizardPageBase
        Public Sub New(ByVal page As UiFramework.WizardPageBase)
            _page = page
            Name = page.Name
        End Sub
        ''' <summary>Checks the page and keeps its values, as Next does.</summary>
        Public Function GetSummary() As Boolean
            Return _page.CanProceed()
        End Function
    End Class
End Namespace
