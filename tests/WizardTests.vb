Imports NorlaTro
Imports Xunit

''' <summary>
''' The NorlaTro wizard control through its real classes: pages, Next and Back, button states, Finish.
''' </summary>
Public Class WizardTests

    ''' <summary>
    ''' Builds a wizard of count pages named Page1 to PageN, with Next and Back on for every page
    ''' and Finish on only for the last, so any Back or Next turned off at the ends comes from the
    ''' wizard itself.
    ''' </summary>
    Private Shared Function MakeWizard(ByVal count As Integer) As Wizard
        Dim wiz As New Wizard
        For i As Integer = 1 To count
            Dim page As New WizardPage
            page.Name = "Page" & i
            page.NextEnabled = True
            page.BackEnabled = True
            page.FinishEnabled = (i = count)
            wiz.Pages.Add(page)
        Next
        wiz.StartItemIndex = 0
        Return wiz
    End Function

    <Fact>
    Public Sub NextAndBackMoveBetweenPagesAndFinishOnTheLast()
        Dim wiz As Wizard = MakeWizard(3)
        Dim moved As New List(Of String)
        AddHandler wiz.OnMoveNext, Sub(p) moved.Add("next " & p.Name)
        AddHandler wiz.OnMoveBack, Sub(p) moved.Add("back " & p.Name)
        Dim finished As Boolean = False
        AddHandler wiz.FinishClick, Sub() finished = True

        Assert.Equal(3, wiz.Controls.OfType(Of WizardPage)().Count())
        Assert.Same(wiz.Pages(0), wiz.CurrentPage)
        ' Back is off on the first page although MakeWizard set BackEnabled on it.
        Assert.False(wiz.cmdBack.Enabled)
        Assert.False(wiz.cmdFinish.Enabled)

        wiz.cmdNext.PerformClick()
        wiz.cmdNext.PerformClick()
        Assert.Same(wiz.Pages(2), wiz.CurrentPage)
        Assert.True(wiz.cmdFinish.Enabled)
        Assert.False(wiz.cmdNext.Enabled)

        wiz.cmdBack.PerformClick()
        Assert.Same(wiz.Pages(1), wiz.CurrentPage)
        ' Each event carries the page moved to: two Nexts from Page1, then one Back, record Page2,
        ' Page3, Page2.
        Assert.Equal({"next Page2", "next Page3", "back Page2"}, moved.ToArray())

        wiz.cmdNext.PerformClick()
        wiz.cmdFinish.PerformClick()
        Assert.True(finished)
    End Sub

    <Fact>
    Public Sub ButtonStateEventsReachTheWizardOnlyFromTheCurrentPage()
        Dim wiz As Wizard = MakeWizard(2)
        Assert.True(wiz.cmdNext.Enabled)
        ' Page 1 is not current, so its change leaves cmdNext as it was; only page 0's changes
        ' reach the button.
        wiz.Pages(1).NextEnabled = False
        Assert.True(wiz.cmdNext.Enabled)
        wiz.Pages(0).NextEnabled = False
        Assert.False(wiz.cmdNext.Enabled)
        wiz.Pages(0).NextEnabled = True
        Assert.True(wiz.cmdNext.Enabled)
    End Sub

    <Fact>
    Public Sub RemovingAPageTakesItOutOfTheWizard()
        Dim wiz As Wizard = MakeWizard(3)
        Dim page As WizardPage = wiz.Pages(2)
        wiz.Pages.Remove(page)
        Assert.Equal(2, wiz.Pages.Count)
        Assert.False(wiz.Controls.Contains(page))
        ' With Page3 gone, Page2 is the last page, so one Next lands there and turns Next off.
        wiz.cmdNext.PerformClick()
        Assert.False(wiz.cmdNext.Enabled)
        Assert.Same(wiz.Pages(1), wiz.CurrentPage)
    End Sub

End Class
