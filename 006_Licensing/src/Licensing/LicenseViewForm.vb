' Displays license text or, in one mode, a sample image. On load, a LicenseFilePath equal to
' gst_FORMTYPE_LICENSE_KEY_INSERT resizes the form and shows the image in the text box's place;
' otherwise LoadLicenseFile fills the text box from a file line by line and then makes it
' read-only. Errors are suppressed with On Error Resume Next, so failures never raise.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Namespace Licensing
Partial Friend Class LicenseViewForm
    Inherits System.Windows.Forms.Form

    Public LicenseFilePath As String

    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub LicenseViewForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        LicenseTextBox.Visible = True
        SampleLicenseImage.Visible = False
        If LicenseFilePath = gst_FORMTYPE_LICENSE_KEY_INSERT Then
            Me.Text = "Invalid License Key"
            Me.Height = VB6.TwipsToPixelsY(3600)
            Me.Width = VB6.TwipsToPixelsX(6100)

            LicenseTextBox.Visible = False
            SampleLicenseImage.Visible = True
            SampleLicenseImage.Left = LicenseTextBox.Left
            ' The image width is the client width minus 70 twips, which leaves a small margin.
            SampleLicenseImage.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 70)
            SampleLicenseImage.Top = LicenseTextBox.Top
            SampleLicenseImage.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - 70)
        Else
            LoadLicenseFile(SetupHelpers.SourceFolder)
        End If
    End Sub

    Public Sub LoadLicenseFile(ByVal filename As String)
        On Error Resume Next
        Dim strLine As String
        LicenseTextBox.ReadOnly = False
        LicenseTextBox.Text = ""
        If Not System.IO.File.Exists(filename) Then Exit Sub
        FileOpen(1, filename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        ' Because errors are suppressed, Err.Number is the only sign that the open failed, and the
        ' box then stays empty and editable.
        If Err.Number > 0 Then
            Exit Sub
        End If
        Do While Not EOF(1)
            strLine = LineInput(1)
            If Err.Number > 0 Then
                Exit Do
            End If
            LicenseTextBox.Text = LicenseTextBox.Text & strLine & vbCrLf
            If Err.Number > 0 Then
                Exit Do
            End If
        Loop
        ' The file number is fixed at 1, so closing it here lets a later call open a file again.
        FileClose(1)
        LicenseTextBox.ReadOnly = True

    End Sub
End Class
End Namespace
