' Builds a wizard container that docks its pages in order, leaving out the report selection page
' when created read-only and passing the read-only flag to the other pages.
Imports Pelvera.Office.Application.Logging

Public Class PageContainer
    Inherits UiFramework.ContainerControlBase

    Private _ReadOnly As Boolean
    Private _reportSelectionPg As ReportSelectionPage
    Private _fieldSelectionPg As FieldSelectionPage
    Private _criteriaPg As CriteriaPage2
    Private _summaryPg As ReportSummaryPage

    Private WithEvents _navigatorPage As ReportSelectionPage

    Public Sub New(Optional ByVal ReadOnly_Renamed As Boolean = False)
        MyBase.New()
        ' This flag must be set before InitializeSubControls runs, because it decides which pages
        ' are created.
        _ReadOnly = ReadOnly_Renamed
        InitializeSubControls()
        InitializeComponent()
    End Sub

    Public Sub InitializeSubControls()
        Try

            If _ReadOnly = False Then
                _reportSelectionPg = New ReportSelectionPage
                AddDockedPage(_reportSelectionPg)
            End If

            _fieldSelectionPg = New FieldSelectionPage(_ReadOnly)
            AddDockedPage(_fieldSelectionPg)

            _criteriaPg = New CriteriaPage2(_ReadOnly)
            AddDockedPage(_criteriaPg)

            _summaryPg = New ReportSummaryPage(_ReadOnly)

            AddDockedPage(_summaryPg)

        Catch ex As Exception
            ' Only the message is logged, and nothing is thrown. Pages docked before the failure
            ' stay in place, and the fields for later pages remain Nothing.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PageContainer", "Initialize()", ex.Message)
        End Try
    End Sub

End Class
