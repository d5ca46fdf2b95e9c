' Runs a license registration dialog. On load it fills its labels from a config read and shows a
' report file's contents. The OK handler either passes a typed license key to
' SetupHelpers.RunInstall or, in the other mode, checks that a backup file exists beside the
' chosen path before calling RunInstall with that path. gb_register_mode is set in Load and
' compared in OkButton_Click, so Load must run before OK is handled. SetupHelpers.NewLicenseUsed
' is cleared on load and cancel and set after a key-mode install attempt.
Imports Microsoft.VisualBasic.Compatibility

Namespace Licensing
Partial Friend Class RegistrationForm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Mode value compared in OkButton_Click against LoadString10530Len38; Load assigns it that
	''' same value.
	''' </summary>
	Dim gb_register_mode As String
	
	Private Sub BrowseFilePathButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BrowseFilePathButton.Click
		Dim owner_hwnd As Integer
		Dim sSavedPath As String
		
		owner_hwnd = Handle.ToInt32
		' The owner handle parents the folder picker to this form; an empty result leaves the
		' existing path in the text box.
		sSavedPath = SetupHelpers.SelectFolder(owner_hwnd)
		If sSavedPath <> "" Then
			FilePathTextBox.Text = sSavedPath
		End If
		
	End Sub
	
	Private Sub CancelButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton.Click
		
		' Cancel records that no new license was used before closing.
		SetupHelpers.NewLicenseUsed = False
		Me.Close()
		
	End Sub
	
	Private Sub OkButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
		' With Resume Next, failures fall through to the next statement; the offline branch reads
		' Err.Description afterwards to extend its message.
		On Error Resume Next
		Dim register_ret As Integer
		Dim new_license As String
		Dim ss As String
		
		If gb_register_mode = PackedStringTable.LoadString10530Len38 Then
			
			new_license = Trim(FirstTextBox.Text)
			
			If new_license = "" Then
				MsgBox(PackedStringTable.LoadString10244Len52, MsgBoxStyle.Information, SetupHelpers.AppTitle)
				Me.DialogResult = System.Windows.Forms.DialogResult.Abort
			Else
				SetupHelpers.RunInstall(SetupHelpers.PackageName, SetupHelpers.PackageVersion, PackedStringTable.LoadString10530Len38, new_license, register_ret)
				' register_ret is read after RunInstall returns; any nonzero value counts as True
				' and gives OK, while zero gives Cancel.
				If register_ret Then
					Me.DialogResult = System.Windows.Forms.DialogResult.OK
				Else
					Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
				End If
				' Set whether or not the install succeeded, so it marks an attempt rather than a
				' success.
				SetupHelpers.NewLicenseUsed = True
				Me.Close()
			End If
			
		Else
			'OFFLINE
			If FilePathTextBox.Text <> "" Then
				' The checked file is FilePathTextBox.Text with this extension appended directly,
				' with no separator inserted between them.
				SetupHelpers.BackupExtension = PackedStringTable.LoadBackupPrefix & SetupHelpers.PackageName & PackedStringTable.LoadBackupSuffix
				
				' Clearing Err first means any description seen below comes from File.Exists or
				' the string loads.
				Err.Clear()
				If System.IO.File.Exists(FilePathTextBox.Text & SetupHelpers.BackupExtension) = False Then
					ss = PackedStringTable.LoadString1744Len138
					If Err.Description <> "" Then
						ss = Err.Description & PackedStringTable.LoadString284Len4 & ss
					End If
					MsgBox(ss, MsgBoxStyle.Exclamation, SetupHelpers.AppTitle)
				Else
					' Unlike the key branch, DialogResult and NewLicenseUsed are left unchanged
					' here.
					SetupHelpers.RunInstall(SetupHelpers.PackageName, SetupHelpers.PackageVersion, PackedStringTable.LoadOfflineMode, FilePathTextBox.Text, register_ret)
					Me.Close()
				End If
			Else
				' With an empty path, only a warning is shown and the dialog stays open.
				MsgBox(PackedStringTable.LoadString8092Len120, MsgBoxStyle.Exclamation, SetupHelpers.AppTitle)
			End If
			
		End If
		
	End Sub
	
	Private Sub RegistrationForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Me.Text = PackedStringTable.LoadString90Len18 & SetupHelpers.AppTitle
		OkButton.Text = PackedStringTable.LoadString5868Len18
		gb_register_mode = PackedStringTable.LoadString10530Len38
		SetupHelpers.NewLicenseUsed = False
		
		LoadLicenseFile(SetupHelpers.ReportFilePath)
		SetupHelpers.SetBaseFolder(SetupHelpers.BaseFolder)
		
		' Get User Info etc
		Dim li_serial, ls_units As String
		Dim ll_type As String = ""
		
		li_serial = ""
		ls_units = ""
		
		' ll_type, li_serial and ls_units are passed as variables so their values can be read back
		' afterwards; the other slots get empty literals or zero.
		SetupHelpers.ReadWriteConfig(PackedStringTable.LoadConfigAction, PackedStringTable.LoadConfigSection, SetupHelpers.WorkFolder, SetupHelpers.PackageName, SetupHelpers.PackageVersion, "", "", "", "", "", "", ll_type, li_serial, "", 0S, "", "", "", "", "", "", "", "", "", "", "", "", ls_units)
		
		LicenseTypeLabel.Text = PackedStringTable.LoadLicenseTypeText
		LicenseTypeLabel.Text = LicenseTypeLabel.Text & li_serial
		
		' The description depends on whether a serial came back from the config read.
		If li_serial = "" Then
			RegisterDescLabel.Text = PackedStringTable.LoadString8638Len242
		Else
			RegisterDescLabel.Text = PackedStringTable.LoadString6252Len172
		End If
		
		' A trial license shows fixed text instead of the stored config value.
		If ll_type = PackedStringTable.LoadTrialLicenseType Then
			PidLabel.Text = PackedStringTable.LoadString5946Len28
		Else
			PidLabel.Text = SetupHelpers.ReadConfigValue(SetupHelpers.PackageName, SetupHelpers.PackageVersion)
		End If
		' The label is hidden and its text moved into PidTextBox at the same left position, so the
		' value shows in a text box in the label's place.
		PidLabel.Visible = False
		
		PidTextBox.Text = PidLabel.Text
		PidTextBox.Left = PidLabel.Left
		
		RegisterDescLabel.Text = PackedStringTable.LoadString5502Len156
	End Sub
	
	Private Sub SampleKeyLabel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SampleKeyLabel.Click
		
		Dim Clk_Registration_URL As New LicenseViewForm
		Clk_Registration_URL.LicenseFilePath = PackedStringTable.LoadString5382Len42
		' ShowDialog blocks until the viewer is dismissed, so the following lines run only
		' afterwards.
		Clk_Registration_URL.ShowDialog()
		Clk_Registration_URL.Close()
		Clk_Registration_URL.LicenseFilePath = PackedStringTable.LoadString350Len8
		
		Clk_Registration_URL = Nothing
		
	End Sub
	
	Private Sub SampleKeyLabel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles SampleKeyLabel.MouseMove
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		
		SampleKeyLabel.Cursor = System.Windows.Forms.Cursors.Hand
		SampleKeyLabel.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Reads p_filename line by line into ActivateInfoTextBox, adding LoadString284Len4 after each
	''' line, then locks the box and gives it the form's background colour. A missing file or failed
	''' open exits early, leaving the box empty and editable.
	''' </summary>
	Public Sub LoadLicenseFile(ByVal p_filename As String)
		On Error Resume Next
		Dim ss As String
		
		ActivateInfoTextBox.ReadOnly = False
		ActivateInfoTextBox.Text = ""
		
		If System.IO.File.Exists(p_filename) = False Then Exit Sub
		' File number 1 is fixed, so it must not already be open elsewhere when this runs.
		FileOpen(1, p_filename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
		
		If Err.Number > 0 Then Exit Sub
		
		Do While Not EOF(1)
			ss = LineInput(1)
			' Errors from a read or append end the loop but still reach FileClose.
			If Err.Number > 0 Then Exit Do
			ActivateInfoTextBox.Text = ActivateInfoTextBox.Text & ss & PackedStringTable.LoadString284Len4
			If Err.Number > 0 Then Exit Do
		Loop
		FileClose(1)
		ActivateInfoTextBox.ReadOnly = True
		ActivateInfoTextBox.BackColor = MyBase.BackColor
		
	End Sub
	
End Class
End Namespace
