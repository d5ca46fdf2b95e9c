' Collects a password for a scheduled task and stores it on a settings object. ScheduleSettings
' carries the task's fields, and the caller passes one to SetPasswordForm. The OK button, or Enter
' in either password box, runs one validation routine. Only when the entries pass does it write
' Password into that settings object and set the dialog result to OK.
Imports Pelvera.Office.Application.Schedule

Public Class ScheduleSettings
    Public Title As String
    Public Arguments As String
    Public IsPrompted As Boolean
    Public Description As String
    Public IsHidden As Boolean
    Public Tag As Object
    Public Owner As Object
    Public RetryCount As Integer
    Public Password As String
    Public Trigger As Object
    Public UserName As String
    Public Domain As String
    Public StartTicks As Long
    Public Action As Object
    Public Target As Object
    Public TimeoutTicks As Long
    Public IntervalTicks As Long
    Public StopType As ScheduleTaskStopType
    Public Sub New()
        ResetDefaults()
    End Sub
    ''' <summary>
    ''' Resets only the optional fields. Title, Password, timing, credentials, trigger and action
    ''' keep their current values.
    ''' </summary>
    Public Sub ResetDefaults()
        Arguments = ""
        IsPrompted = False
        Description = ""
        IsHidden = False
        Tag = Nothing
        Owner = Nothing
        RetryCount = 0
    End Sub
End Class

Public Class SetPasswordForm
    Inherits System.Windows.Forms.Form
    Dim settings As ScheduleSettings
    ''' <summary>
    ''' The form keeps this reference, so an accepted password lands in the caller's own
    ''' ScheduleSettings object.
    ''' </summary>
    Public Sub New(ByRef taskSettings As ScheduleSettings)
        MyBase.New()
        InitializeComponent()
        settings = taskSettings
    End Sub
    Private Sub ValidatePassword()
        Dim isValid As Boolean = True
        ' The empty warning shows only when both boxes are blank. If just one is blank, the texts
        ' differ and the mismatch message appears instead.
        If PasswordBox.Text = "" And ConfirmPasswordBox.Text = "" Then
            MsgBox("Password should not be empty.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
            isValid = False
        End If
        If isValid Then
            If PasswordBox.Text = ConfirmPasswordBox.Text Then
                ' Password is assigned only after a match, so a rejected attempt leaves the
                ' earlier value unchanged.
                settings.Password = PasswordBox.Text
                isValid = True
            Else
                MsgBox("Password and confirm password must be same", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
                isValid = False
            End If
        End If
        If isValid Then
            ' Setting DialogResult closes a form shown with ShowDialog; on failure the form stays
            ' open for another try.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub SetPasswordForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Opacity = 1 'Opacity is the property which is used for showing transperency of the form 1 = opaqueness and .1 = very more transperency
        AllowTransparency = False
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ValidatePassword()
    End Sub

    Private Sub ConfirmPasswordBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ConfirmPasswordBox.KeyDown
        ' Enter here submits exactly as the OK button does.
        If e.KeyCode = Keys.Enter Then
            ValidatePassword()
        End If
    End Sub

    Private Sub PasswordBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PasswordBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            ValidatePassword()
        End If
    End Sub
End Class
