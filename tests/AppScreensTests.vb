Imports AdminReport
Imports App.SettingsCopy
Imports Pelvera.Office.Application.WindowsManagement

''' <summary>The application layer's dialogs, opened and answered as a user would.</summary>
Public Class AppScreensTests

    ''' <summary>
    ''' Controls.Find searches nested containers too. Single throws when the name is missing or
    ''' appears twice, so a renamed control fails the test immediately.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub CheckNamesResolvesAChosenMatchAndRefusesAnUnknownName()
        ' The first argument lists the candidate matches as "Name [address];" entries, and the
        ' second is the name the user typed.
        Using dialog As New CheckNamesDialog("Ann Lee [ann.lee@arksp.test];Anne Roy [anne.roy@arksp.test];", "Ann")
            dialog.Show()
            ' The selection is cleared first, so setting SelectedIndex to 1 leaves only the second
            ' candidate chosen.
            Find(Of ListBox)(dialog, "NameList").ClearSelected()
            Find(Of ListBox)(dialog, "NameList").SelectedIndex = 1
            Find(Of RadioButton)(dialog, "optChange").Checked = True
            Find(Of Button)(dialog, "cmdOK").PerformClick()
            Assert.True(dialog._changeSelected)
            Assert.Equal("Anne Roy", dialog._selectedName)
            ' Confirming a match also caches its address in AppCommon.SettingsCache, keyed by the
            ' display name.
            Assert.Equal("anne.roy@arksp.test", AppCommon.SettingsCache("Anne Roy"))
        End Using

        ' With no candidates the change option is disabled. OK still closes with OK, reporting no
        ' change and an empty name.
        Using dialog As New CheckNamesDialog("", "Zed")
            dialog.Show()
            Assert.False(Find(Of RadioButton)(dialog, "optChange").Enabled)
            Find(Of Button)(dialog, "cmdOK").PerformClick()
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.False(dialog._changeSelected)
            Assert.Equal("", dialog._selectedName)
        End Using
    End Sub

    <Fact>
    Public Sub CopyMoveConfirmationReturnsTheChoice()
        Using form As New CopyMoveConfirmationForm()
            form.Show()
            ' Choice starts as Cancel, so a form closed without pressing a button reads as
            ' cancelled.
            Assert.Equal(CopyMoveChoice.Cancel, form.Choice)
            Find(Of Button)(form, "MoveButton").PerformClick()
            Assert.Equal(CopyMoveChoice.Move, form.Choice)
        End Using
    End Sub

    ''' <summary>Answers the next message box: Yes where it asks, else OK.</summary>
    Private Shared Sub AnswerNextMessageBox()
        ' The WinForms timer ticks on the UI thread while the message box's modal loop is running.
        ' That lets it reach the box that PerformClick opens and blocks on.
        Dim timer As New Timer() With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       ' The timer stops on the first box it finds, so each call
                                       ' answers exactly one message box.
                                       timer.Stop()
                                       ' The "&" mnemonic markers are stripped before comparing. A
                                       ' box offering Yes is a confirmation and gets Yes; any
                                       ' other box gets OK. Setting DialogResult closes the modal
                                       ' box.
                                       box.DialogResult = If(box.Controls.OfType(Of Button)().Any(Function(b) b.Text.Replace("&", "") = "Yes"), DialogResult.Yes, DialogResult.OK)
                                   Next
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub ProfileManagerListsAddsAndRemovesStoredProfiles()
        ' Six hex digits of a GUID make a user name unlikely to clash with profiles left over from
        ' earlier runs.
        Dim profile As String = "ARKSPTEST\user" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Using add As New AddProfileDialog()
            add.Show()
            Find(Of TextBox)(add, "UserNameTextBox").Text = profile
            Find(Of TextBox)(add, "PasswordTextBox").Text = "secret"
            ' With the confirmation not matching, OK shows a warning box and stores nothing, which
            ' the next assert checks.
            Find(Of TextBox)(add, "ConfirmTextBox").Text = "other"
            AnswerNextMessageBox()
            Find(Of Button)(add, "OkButton").PerformClick()
            Assert.False(WindowsProfileStore.CredentialExists(profile))
            Find(Of TextBox)(add, "ConfirmTextBox").Text = "secret"
            Find(Of Button)(add, "OkButton").PerformClick()
            Assert.Equal(DialogResult.OK, add.DialogResult)
            Assert.Equal(profile, add.ProfileName)
        End Using

        Using form As New ProfileManagerForm()
            form.Show()
            Dim list As ListBox = Find(Of ListBox)(form, "ProfileList")
            Assert.Contains(profile, list.Items.Cast(Of String)())
            list.SelectedItem = profile
            ' Removing a profile asks for confirmation, which the helper answers with Yes.
            AnswerNextMessageBox()
            Find(Of Button)(form, "RemoveButton").PerformClick()
            Assert.DoesNotContain(profile, list.Items.Cast(Of String)())
        End Using
        ' Removal deletes the stored credential itself, not just the list entry.
        Assert.False(WindowsProfileStore.CredentialExists(profile))
    End Sub

End Class
