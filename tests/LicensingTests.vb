Imports System.Reflection
Imports Licensing

''' <summary>
''' Drives the licensing library's modal windows with timed steps. Every test works in its own new,
''' empty data folder.
''' </summary>
Public Class LicensingTests

    ''' <summary>
    ''' Each call gives a fresh, empty folder, so no licence or trial data carries over from one
    ''' test to another.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "lic-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' Runs action, which opens modal windows, while a timer plays the user's steps one a tick on
    ' this thread's window then on top.
    Private Shared Sub Drive(ByVal action As Action, ByVal ParamArray steps() As Action(Of Form))
        ' Counts the steps handed out. The assertion at the end fails if fewer windows appeared
        ' than there are steps.
        Dim done As Integer = 0
        Dim timer As New Timer With {.Interval = 700}
        AddHandler timer.Tick, Sub()
                                   ' The last open form that belongs to this thread
                                   ' (InvokeRequired is False) is taken as the one on top.
                                   Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) Not f.InvokeRequired)
                                   If top Is Nothing OrElse done >= steps.Length Then Return
                                   Dim [step] As Action(Of Form) = steps(done)
                                   done += 1
                                   ' Posting the step lets Tick return first, so the step runs
                                   ' inside the modal window's own message loop instead of inside
                                   ' the timer callback.
                                   top.BeginInvoke(New MethodInvoker(Sub() [step](top)))
                               End Sub
        timer.Start()
        Try
            ' The action blocks inside modal loops. The timer lives on this same thread and keeps
            ' ticking through those loops.
            action()
        Finally
            ' Disposing in Finally stops the ticks even when the action throws, so no step fires
            ' during a later test.
            timer.Dispose()
        End Try
        Assert.Equal(steps.Length, done)
    End Sub

    Private Shared Sub Click(ByVal form As Form, ByVal buttonName As String)
        ' The button is read as a property because WithEvents fields are exposed that way. A wrong
        ' name makes GetProperty return Nothing, and the call then throws.
        CType(form.GetType().GetProperty(buttonName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(form), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub WithNoKeyTheEngineAnswersNotActivatedAndNoTrial()
        Dim manager As New LicenseManager()
        manager.SetDataFolder(NewFolder())
        Assert.False(manager.IsActivated)
        Assert.False(manager.IsTrialValid)

        ' The main check reads no licence (format violated), says so in a message and refuses.
        Dim result As LicenseManager.ActivationResult = LicenseManager.ActivationResult.Success
        ' result starts at Success, so the assertion also fails if the lambda never assigns it.
        ' The only step closes the message box.
        Drive(Sub() result = manager.RunActivation("ARKSP2007", "4.1", 0), Sub(box) box.Close())
        Assert.Equal(LicenseManager.ActivationResult.InvalidKey, result)
    End Sub

    <Fact>
    Public Sub MovingTheDataFolderHandsTheNewFolderToTheCallback()
        Dim oldFolder As String = NewFolder(), target As String = NewFolder()
        Dim moves As New List(Of String)

        ' The callback records each move as "old>new", so the assertion can check both paths and
        ' how many moves there were.
        Drive(Sub() Call New LicenseManager().ShowAboutDialog(Nothing, True, Nothing, NewFolder(), oldFolder, oldFolder, "ARKSP2007", False,
                                                         Sub(oldPath, newPath) moves.Add(oldPath & ">" & newPath), Nothing),
              Sub(about) Click(about, "ChangeAppDataFolderButton"),
              Sub(dialog)
                  ' The folder dialog's tree: Desktop, My Computer, the root drive, then the path.
                  Dim tree As TreeView = dialog.Controls.OfType(Of TreeView)().Single()
                  Dim node As TreeNode = tree.Nodes(0)
                  node.Expand()
                  node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "My Computer")
                  node.Expand()
                  node = node.Nodes(0)
                  ' The target path is trimmed and split on '/', and each part is looked up among
                  ' the children of the node before it, starting from the first node under My
                  ' Computer.
                  For Each part As String In target.Trim("/"c).Split("/"c)
                      node.Expand()
                      node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = part)
                  Next
                  tree.SelectedNode = node
                  CType(dialog.AcceptButton, Button).PerformClick()
              End Sub,
              Sub(about) about.Close())

        ' Expects exactly one move, from the old folder to the chosen folder with the product
        ' folder name appended.
        Assert.Equal({oldFolder & ">" & Path.Combine(target, "ARKSP2007")}, moves)
    End Sub
End Class
