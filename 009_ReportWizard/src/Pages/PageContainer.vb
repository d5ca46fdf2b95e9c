' Builds the page's child components on construction, adding each with AddPage, and logs rather
' than throws any error.
Imports ReportWizard
Imports Pelvera.Office.Application.Logging

Namespace Global.Pages
	Partial Public Class PageContainer

		Private WithEvents componentStore As ComponentCollection

		Private containerPage As ComponentCollection
		Private toolbar As PageToolbar
		Private footer As PageFooter
		Private pageListControl As PageList
    Private isDesignMode As Boolean

    Public Sub New(Optional ByVal isDesignMode As Boolean = False)
      Me.isDesignMode = isDesignMode
      ' isDesignMode must be set first, since InitializeChildren reads it.
      InitializeChildren()
      InitializeComponent()
    End Sub

    Public Sub InitializeChildren()
			Try
        ' In design mode containerPage stays Nothing.
        If Not isDesignMode Then
          containerPage = New ComponentCollection()
          AddPage(containerPage)
        End If

        toolbar = New PageToolbar(isDesignMode)
        AddPage(toolbar)
        footer = New PageFooter(isDesignMode)
        AddPage(footer)
        pageListControl = New PageList(isDesignMode)
        AddPage(pageListControl)
      Catch ex As Exception
        ' An error stops later children from being created; they stay Nothing.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("PageContainer", "Initialize()", ex.Message)
      End Try
    End Sub
  End Class
End Namespace
