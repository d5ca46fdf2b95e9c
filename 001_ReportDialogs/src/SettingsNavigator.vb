Imports Pelvera.Office.Application.UI
Imports System.Windows.Forms
''' <summary>
''' Hosts exactly one settings page, chosen by the view name given at construction. That page edits
''' the holder passed in.
''' </summary>
Public Class SettingsNavigator
    Inherits NavigatorBase
    Dim _viewName As String
    Dim _sqlServerSettingsPage As SqlServerSettingsPage
    Dim _iisLogFilesDirectoryView As IisLogFilesDirectoryView
    Dim _emailSettingsView As EmailSettingsView
    Dim _directoryServerSettingsView As DirectoryServerSettingsView
    Dim _auditSettingsView As AuditSettingsView
    Dim _profileManagerView As ProfileManagerView
    ''' <summary>
    ''' Each holder starts as a new instance, so the holders not chosen by the view name still hold
    ''' an object.
    ''' </summary>
    Dim _auditSettings As New AuditSettings
    Dim _sqlServerSettings As New SqlServerSettings
    Dim _directoryServerSettings As New DirectoryServerSettings
    Dim _emailSettings As New EmailSettings
    Dim _iisLogSettings As New IisLogSettings
    Dim _profileManagerSettings As New ProfileManagerSettings
    ''' <summary>
    ''' The holder is cast, not copied, so the page's edits and its Modified flag show through the
    ''' caller's object. A holder of the wrong type for the view name throws InvalidCastException.
    ''' An unknown name leaves it unused.
    ''' </summary>
    Public Sub New(ByVal parentPanel As Windows.Forms.Panel, ByVal viewName As String, ByRef settings As Object)
        MyBase.New(parentPanel)
        _viewName = viewName
        ' These names must match the ones tested in CreateFormView exactly.
        Select Case viewName
            Case "Audit Settings"
                _auditSettings = CType(settings, AuditSettings)
            Case "SQL Server Settings"
                _sqlServerSettings = CType(settings, SqlServerSettings)
            Case "IIS Log Files Directory"
                _iisLogSettings = CType(settings, IisLogSettings)
            Case "Email Settings"
                _emailSettings = CType(settings, EmailSettings)
            Case "Directory Server Settings"
                _directoryServerSettings = CType(settings, DirectoryServerSettings)
            Case "Profile Manager"
                _profileManagerSettings = CType(settings, ProfileManagerSettings)
        End Select
    End Sub
#Region "Navigator Methods"
    ''' <summary>
    ''' Creates the formview that needs to be displayed in the navigator.
    ''' </summary>
    ''' <param name="viewName">The name of the formview.</param>
    ''' <returns>The formview object.</returns>
    Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
        'Based on the formview name you can create individual formview objects.
        Dim view As FormView = Nothing
        ' Selects on the name stored at construction, not the argument, which only names the view.
        ' An unknown name returns Nothing.
        Select Case _viewName
            Case "Audit Settings"
                _auditSettingsView = New AuditSettingsView(viewName, _auditSettings)
                view = _auditSettingsView
            Case "SQL Server Settings"
                _sqlServerSettingsPage = New SqlServerSettingsPage(viewName, _sqlServerSettings)
                view = _sqlServerSettingsPage
            Case "IIS Log Files Directory"
                _iisLogFilesDirectoryView = New IisLogFilesDirectoryView(viewName, _iisLogSettings)
                view = _iisLogFilesDirectoryView
            Case "Email Settings"
                _emailSettingsView = New EmailSettingsView(viewName, _emailSettings)
                view = _emailSettingsView
            Case "Directory Server Settings"
                _directoryServerSettingsView = New DirectoryServerSettingsView(viewName, _directoryServerSettings)
                view = _directoryServerSettingsView
            Case "Profile Manager"
                _profileManagerView = New ProfileManagerView(viewName, _profileManagerSettings)
                view = _profileManagerView
        End Select
        Return view
    End Function
    ''' <summary>
    ''' Holds the node tree that you want to display under the control.
    ''' </summary>
    Protected Overrides Sub Initialize()
        'Clear the existing formviews if any.
        NodeTree.Clear()
        'Add the formview name in to the node tree of the control.
        'You can also add in a heirarchy. For eg: mynodetree.Add("manager", "director", "chief")
        If Not (String.IsNullOrEmpty(_viewName)) Then
            ' Adds one node only. An empty or missing name leaves the tree empty.
            NodeTree.AddLast(_viewName)
        End If
    End Sub
#End Region

End Class
