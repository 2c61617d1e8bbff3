' Provides design-time behavior for the Wizard control. It adds Add New Page and Remove Page
' verbs, lets clicks reach the wizard's navigation buttons, and repaints the wizard when page
' selection changes. Initialize must run first, because it stores the component in wiz, which
' every other member reads. Both verbs make their change to the Pages collection inside a designer
' transaction, bracketed by component-changing and component-changed notifications, so the host
' sees the change as one edit.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms.Design


Public Class WizardDesigner
    Inherits ControlDesigner
    ''' <summary>
    ''' The designed wizard, set in Initialize. Until then, ContainsWizardPage returns False and the
    ''' other members that read it fail.
    ''' </summary>
    Private wiz As Wizard = Nothing
    Private m_designerVerbs As DesignerVerbCollection = Nothing
    ''' <summary>
    ''' Records whether any page was selected at the last selection change, so the switch from
    ''' selected to not selected can be detected.
    ''' </summary>
    Private m_savedSelection As Boolean
    Public Sub New()
        m_designerVerbs = New DesignerVerbCollection()
    End Sub

    Public Overrides Sub Initialize(ByVal component As IComponent)
        MyBase.Initialize(component)
        Try
            Dim selectionService As ISelectionService = DirectCast(GetService(GetType(ISelectionService)), ISelectionService)
            AddHandler selectionService.SelectionChanged, AddressOf OnSelectionChanged
            wiz = DirectCast(component, NorlaTro.Wizard)
            ' Verbs.Add goes through the Verbs property, which touches Item(1) before the second
            ' verb exists; that property's empty Catch absorbs the failure, so both adds still
            ' happen.
            Dim nAdded As Integer = Verbs.Add(New DesignerVerb("Add New Page" & vbLf, AddressOf AddNewPage))
            nAdded = Verbs.Add(New DesignerVerb("Remove Page", AddressOf RemovePage))
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Function GetHitTest(ByVal point As Point) As Boolean
        ' The point arrives in screen coordinates and is converted to pnlNav client coordinates.
        ' Returning True lets the control itself take the mouse, so the navigation buttons can be
        ' clicked at design time.
        Dim hitButton As Button = CType(wiz.pnlNav.GetChildAtPoint(wiz.pnlNav.PointToClient(point)), Button)
        If (hitButton IsNot Nothing) Then
            Return True
        End If
        Return False
    End Function


    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim selectionService As ISelectionService = DirectCast(GetService(GetType(ISelectionService)), ISelectionService)
            Dim bSelected As Boolean = False
            If selectionService Is Nothing Then
                Return
            End If
            For Each oPage As WizardPage In wiz.Pages
                If selectionService.GetComponentSelected(oPage) Then
                    bSelected = True
                End If
            Next
            ' Repaints whenever a page is selected, and once more when selection leaves all pages:
            ' if the saved value is True and no page is selected now, it repaints and saves False,
            ' and later non-page selections do nothing.
            If bSelected <> m_savedSelection OrElse bSelected Then
                m_savedSelection = bSelected
                wiz.Invalidate()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    Friend Sub AddNewPage(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim designerHost As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim componentChangeSvc As IComponentChangeService = DirectCast(GetService(GetType(IComponentChangeService)), IComponentChangeService)
            Dim transaction As DesignerTransaction = designerHost.CreateTransaction("Add Wizard Page")
            componentChangeSvc.OnComponentChanging(wiz, Nothing)
            Dim newPageToAdd As WizardPage = DirectCast(designerHost.CreateComponent(GetType(WizardPage)), WizardPage)
            Dim sNewPageName As String = "Page"
            Dim count As Integer = 1
            ' Picks the lowest free number. With pages named Page1 and Page3, Page1 is taken, so
            ' count becomes 2; Page2 is free and becomes the name.
            While ContainsWizardPage(sNewPageName & count.ToString())
                Interlocked.Increment(count)
            End While
            newPageToAdd.Text = sNewPageName & count.ToString()

            ' CreateComponent has already sited the page in the host. Adding it to Pages between
            ' the changing and changed notifications records the collection change inside the
            ' transaction.
            Dim nIndex As Integer = wiz.Pages.Add(newPageToAdd)
            componentChangeSvc.OnComponentChanged(wiz, Nothing, Nothing, Nothing)

            transaction.Commit()
            wiz.Invalidate(True)
            wiz.AssembleHandlers()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Friend Sub RemovePage(ByVal sender As Object, ByVal e As EventArgs)
        Dim transaction As DesignerTransaction = Nothing
        Try
            Dim designerHost As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim changeService As IComponentChangeService = DirectCast(GetService(GetType(IComponentChangeService)), IComponentChangeService)
            Dim selService As ISelectionService = DirectCast(GetService(GetType(ISelectionService)), ISelectionService)

            ' Removes the wizard's current page, not whatever the selection service reports.
            Dim selPage As WizardPage = wiz.SelectedPage
            If selPage Is Nothing Then
                MsgBox("Select some pages, too. Else we are unable to determine where to start the next.")
                Return
            End If
            transaction = designerHost.CreateTransaction("Delete Wizard Page")
            changeService.OnComponentChanging(wiz, Nothing)

            wiz.Pages.Remove(selPage)
            ' The page leaves Pages before DestroyComponent removes it from the host, and both
            ' steps happen inside the transaction.
            designerHost.DestroyComponent(selPage)

            changeService.OnComponentChanged(wiz, Nothing, Nothing, Nothing)
            transaction.Commit()
            If wiz.Pages.Count > 0 Then
                ' Activates by the fixed name Page1, whichever page was removed.
                wiz.SetActivePage("Page1")
            End If
        Catch ex As Exception
            ' A failure cancels the open transaction so partial edits roll back. The message shown
            ' depends on whether any pages remain.
            If transaction IsNot Nothing Then
                transaction.Cancel()
            End If
            If wiz.Pages.Count > 0 Then
                MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Application.ProductName)
            Else
                MsgBox("You can not delete your last page because wizard have to have at least one page", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Application.ProductName)
            End If

        End Try

    End Sub

    Public Function ContainsWizardPage(ByVal name As String) As Boolean
        Dim nPage As WizardPage
        If wiz Is Nothing Then
            Return False
        End If
        For Each nPage In wiz.Pages
            ' Matches on the page's Text, which is the name AddNewPage assigns.
            If nPage.Text = name Then
                Return True
            End If
        Next
        Return False

    End Function

    Public Overrides ReadOnly Property AssociatedComponents() As System.Collections.ICollection
        Get
            Return wiz.Pages
        End Get
    End Property

    <ComVisible(True)> _
    Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
        Get
            Try
                If wiz.Pages.Count = 0 Then
                    ' Item(1) is the Remove Page verb, the second one added in Initialize. It is
                    ' disabled while the wizard has no pages.
                    m_designerVerbs.Item(1).Enabled = False
                Else
                    m_designerVerbs.Item(1).Enabled = True
                End If

            Catch ex As Exception
            End Try

            Return m_designerVerbs
        End Get
    End Property


End Class
