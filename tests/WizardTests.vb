Imports Wizard

Public Class WizardTests

    <Fact>
    Public Sub NavigationSkipsTheSkippedPageAndReportsFirstAndLast()
        Dim container As New WizardPageContainer()
        Dim first As New WizardPage(), middle As New WizardPage(), last As New WizardPage()
        middle.IsSkipped = True
        container.AddPage(first)
        container.AddPage(middle)
        container.AddPage(last)

        Dim changes As New List(Of String)
        Dim states As New List(Of String)
        AddHandler container.PageChanged, Sub(oldPage, newPage) changes.Add(Name(oldPage, first, middle, last) & ">" & Name(newPage, first, middle, last))
        AddHandler container.NavigationStateChanged, Sub(isFirst, isLast, page) states.Add(Name(page, first, middle, last) & ":" & isFirst & ":" & isLast)

        container.Start()
        Assert.Same(first, container.CurrentPage)
        container.Navigate(NavigationDirection.Next)
        Assert.Same(last, container.CurrentPage)
        container.Navigate(NavigationDirection.Next)
        Assert.Same(last, container.CurrentPage)
        container.Navigate(NavigationDirection.Previous)
        Assert.Same(first, container.CurrentPage)

        Assert.Equal({"first>last", "last>", "last>first"}, changes)
        Assert.Equal({"first:True:False", "last:False:True", "first:True:False"}, states)
    End Sub

    Private Shared Function Name(page As WizardPage, first As WizardPage, middle As WizardPage, last As WizardPage) As String
        If page Is first Then Return "first"
        If page Is middle Then Return "middle"
        If page Is last Then Return "last"
        Return ""
    End Function

End Class
