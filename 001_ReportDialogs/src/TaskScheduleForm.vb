' Declares the controls of a designer-generated Windows Forms dialog as Friend WithEvents fields,
' plus a private account-name field and a label constant. It also overrides Dispose to release the
' component container before the base form cleans up. The panels, group boxes, pickers, numeric
' spinners and checkboxes are plain fields here, so the layout and the event handling come from
' whatever code in the class assigns and handles them.
Imports Pelvera.Office.Application.WindowsManagement
Imports System.Windows.forms
Imports Microsoft.Sharepoint
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.Win32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TaskScheduleForm
    Inherits Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, any method in the class with a Handles clause naming
    ''' one of them is attached when the field is assigned and detached when it is reassigned.
    ''' Swapping in a new control object therefore moves its handlers to the new instance. Friend
    ''' access lets other code in the same assembly reach each control directly.
    ''' </summary>
    Friend WithEvents _pnlScheduleSettings As System.Windows.Forms.Panel
    Friend WithEvents _grpSeparator1 As System.Windows.Forms.GroupBox
    Friend WithEvents _lblRunAs As System.Windows.Forms.Label
    Friend WithEvents _txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents _lblTaskName As System.Windows.Forms.Label
    Friend WithEvents _txtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents _btnSetPassword As System.Windows.Forms.Button
    Friend WithEvents _lblPasswordNote As System.Windows.Forms.Label
    Friend WithEvents _pnlTop As System.Windows.Forms.Panel
    Friend WithEvents _picSchedule As System.Windows.Forms.PictureBox
    Friend WithEvents _picPageIcon As System.Windows.Forms.PictureBox
    Friend WithEvents _pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents _btnAdd As System.Windows.Forms.Button
    Friend WithEvents _btnEdit As System.Windows.Forms.Button
    Friend WithEvents _btnDelete As System.Windows.Forms.Button
    Friend WithEvents _btnCancel As System.Windows.Forms.Button
    Friend WithEvents _btnOk As System.Windows.Forms.Button
    Friend WithEvents _lblDescription As System.Windows.Forms.Label
    Friend WithEvents _lblReportSettings As System.Windows.Forms.Label
    Friend WithEvents _grpSeparator2 As System.Windows.Forms.GroupBox
    Friend WithEvents _grpTaskGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _gridTasks As System.Windows.Forms.DataGridView
    Friend WithEvents _btnViewReport As System.Windows.Forms.Button
    Friend WithEvents _grpDailyInfo As System.Windows.Forms.GroupBox
    Friend WithEvents _udDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents _lblEvery As System.Windows.Forms.Label
    Friend WithEvents _lblDays As System.Windows.Forms.Label
    Friend WithEvents _grpIdleInfo As System.Windows.Forms.GroupBox
    Friend WithEvents _udMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents _lblUnit12 As System.Windows.Forms.Label
    Friend WithEvents _lblUnit13 As System.Windows.Forms.Label
    Friend WithEvents _grpOnceInfo As System.Windows.Forms.GroupBox
    Friend WithEvents _lblOnceDate As System.Windows.Forms.Label
    Friend WithEvents _dtpOnce As System.Windows.Forms.DateTimePicker
    Friend WithEvents _grpWeeklyInfo As System.Windows.Forms.GroupBox
    Friend WithEvents _udWeeks As System.Windows.Forms.NumericUpDown
    Friend WithEvents _chkTuesday As System.Windows.Forms.CheckBox
    Friend WithEvents _chkWednesday As System.Windows.Forms.CheckBox
    Friend WithEvents _chkThursday As System.Windows.Forms.CheckBox
    Friend WithEvents _chkFriday As System.Windows.Forms.CheckBox
    Friend WithEvents _chkSaturday As System.Windows.Forms.CheckBox
    Friend WithEvents _chkSunday As System.Windows.Forms.CheckBox
    Friend WithEvents _chkMonday As System.Windows.Forms.CheckBox
    Friend WithEvents _lblUnit6 As System.Windows.Forms.Label
    Friend WithEvents _lblUnit11 As System.Windows.Forms.Label
    Friend WithEvents _grpMonthlyInfo As System.Windows.Forms.GroupBox
    Friend WithEvents _btnMonths As System.Windows.Forms.Button
    Friend WithEvents _optDay As System.Windows.Forms.RadioButton
    Friend WithEvents _optThe As System.Windows.Forms.RadioButton
    Friend WithEvents _cboWeek As System.Windows.Forms.ComboBox
    Friend WithEvents _lblUnit2 As System.Windows.Forms.Label
    Friend WithEvents _lblUnit3 As System.Windows.Forms.Label
    Friend WithEvents _udMonthDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents _cboDay As System.Windows.Forms.ComboBox
    Friend WithEvents _dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents _lblStartTime As System.Windows.Forms.Label
    Friend WithEvents _cboScheduleTask As System.Windows.Forms.ComboBox
    Friend WithEvents _lblUnit9 As System.Windows.Forms.Label
    Friend WithEvents _btnAdvanced As System.Windows.Forms.Button
    Friend WithEvents _lblTaskDescription As System.Windows.Forms.Label


    ''' <summary>
    ''' Starts as Nothing, so code that reads it must allow for the case where it was never
    ''' assigned.
    ''' </summary>
    Private _accountName As String
    ''' <summary>
    ''' As a Private Const, the value is fixed at compile time and visible only inside this class,
    ''' so changing it affects no other type.
    ''' </summary>
    Private Const TaskLabel As String = "Task"

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base cleanup run even if disposing the container throws.
        ' Without it, an exception here would leave the form's own resources unreleased.
        Try
            ' disposing is True only on an explicit Dispose call, so managed objects like the
            ' container are touched only then and not during finalization. The Nothing check
            ' covers a form whose container was never created.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Passing the same flag on lets the base Form run its own cleanup along the matching
            ' path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
