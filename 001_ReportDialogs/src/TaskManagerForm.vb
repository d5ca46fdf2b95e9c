' A Windows Forms designer partial of a task-manager window. It declares the window's menus, tool
' strips, panels, a tree, a rich text box and grids as `Friend WithEvents` fields, so that event
' handlers elsewhere in the class can attach through `Handles` clauses. It also holds the form's
' private state flags and two public members, and overrides `Dispose` to release the designer's
' component container before the base form tears down.
Imports Pelvera.Office.Application.WindowsManagement
Imports System.Runtime.InteropServices
Imports Pelvera.ARKSP.UIManagement.ControlsManagement
Imports Pelvera.Office.Application
Imports Pelvera.ARKSP.UIManagement
Imports Microsoft.SharePoint.Utilities
Imports Pelvera.Office.Application.UI
Imports System.ComponentModel
Imports Pelvera.ARKSP
Imports Pelvera.Office.Application.UI.WinForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TaskManagerForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' `WithEvents` ties any `Handles` clause to whatever object the field holds. Assigning a new
    ''' control to one of these fields detaches the handlers from the old instance and attaches them
    ''' to the new one. `Friend` access lets other code in the same assembly reach each control.
    ''' </summary>
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents TasksMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Three nested `SplitContainer` fields divide the client area. Resizing behaviour depends on
    ''' which panel of each splitter a child control is placed in.
    ''' </summary>
    Friend WithEvents HSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents VSplitter1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblTaskProperties As System.Windows.Forms.Label
    Friend WithEvents VSplitter2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TasksTree As System.Windows.Forms.TreeView
    Friend WithEvents RTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents SettingsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TaskActionsToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
    Friend WithEvents NewTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EditTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RunNowButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CleanUpHistoryButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblHistoryActions As System.Windows.Forms.Label
    Friend WithEvents HistoryActionsToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents TaskActivityViewButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RefreshButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ActionsPanel As System.Windows.Forms.Panel
    Friend WithEvents SchedulePanel As System.Windows.Forms.Panel
    Friend WithEvents TasksPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTasks As System.Windows.Forms.Label
    Friend WithEvents ReportsPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HistoryPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ActionsPaneLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents CloseButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HistoryActionsPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskActionsPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTaskActions As System.Windows.Forms.Label
    Friend WithEvents cmdRecentTasks As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' These four columns belong to a grid that is not declared among these fields. `Column3` is a
    ''' link column, so its cells render as clickable hyperlinks rather than plain text.
    ''' </summary>
    Friend WithEvents StartTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EndTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents CreateWindowsTaskButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Declared `WithEvents` like the controls, so events raised by this updater can be handled
    ''' with `Handles` clauses in the form.
    ''' </summary>
    Friend WithEvents _processStatusUpdater As Pelvera.Office.Application.UI.ProcessStatusUpdater

    ''' <summary>
    ''' Class-level `Dim` fields are private to the form and start at `False` or `Nothing` for each
    ''' new instance.
    ''' </summary>
    Dim _initialized As Boolean
    Private Const _appName As String = "TaskManager"
    Dim _pendingTaskName As String
    ''' <summary>
    ''' Each name in this single `Dim` gets its own `As Boolean` type, so all five flags start as
    ''' `False`.
    ''' </summary>
    Dim _isSchedulerAvailable As Boolean, _isDirty As Boolean, _isLoading As Boolean, _isRunNowRequested As Boolean, _hasUserPermission As Boolean
    Dim _runAsAccount As String
    Dim _isHistoryVisible As Boolean, _historyHasRows As Boolean
    ''' <summary>
    ''' As a public `Const`, this value is copied into any assembly that references it at compile
    ''' time. Changing it therefore needs those assemblies rebuilt to stay consistent.
    ''' </summary>
    Public Const RunNowSuffix As String = "-ARKSP-RUNNOW"
    ''' <summary>
    ''' Public and never assigned here, so it reads as `DateTime.MinValue` until other code sets it.
    ''' </summary>
    Public LastRun As DateTime

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The `Try`/`Finally` ensures the base form is disposed even if releasing the component
        ' container throws.
        Try
            ' `disposing` is `False` when called from a finalizer, where other managed objects
            ' must not be touched. The `Nothing` check covers a form whose designer created no
            ' container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Passing `disposing` through lets the base form release its window handle and child
            ' controls under the same rule.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
