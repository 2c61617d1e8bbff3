''' <summary>
''' The pages of a Wizard. It tells the wizard when a page is added or removed and passes on each
''' page's Next, Back and Finish button state changes.
''' </summary>
<Serializable()> _
Public Class PageCollection
    Inherits System.Collections.CollectionBase

    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Added(ByVal value As Object)
    ''' <summary>
    ''' ItemRemoved passes the removed page as the sender, not the collection, and the wizard relies
    ''' on this to find the page to take out of its controls.
    ''' </summary>
    Public Event ItemRemoved(ByVal sender As Object, ByVal e As EventArgs)
    Public Event NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)

    Default Public Property Item(ByVal index As Integer) As WizardPage
        Get
            ' An out-of-range index, including any index on an empty collection, yields Nothing
            ' rather than an exception.
            If index < 0 OrElse index >= List.Count Then Return Nothing
            Return CType(List(index), WizardPage)
        End Get
        Set(ByVal Value As WizardPage)
            List(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the new page's index. OnInsertComplete has already run by then.
    ''' </summary>
    Public Function Add(ByVal value As WizardPage) As Integer
        Return List.Add(value)
    End Function

    ''' <summary>
    ''' Each page goes through Add, so each one raises its own Added and Changed.
    ''' </summary>
    Public Sub AddRange(ByVal pages() As WizardPage)
        For Each page As WizardPage In pages
            Add(page)
        Next
    End Sub

    Public Sub Remove(ByVal value As WizardPage)
        List.Remove(value)
    End Sub

    Public Function IndexOf(ByVal value As WizardPage) As Integer
        Return List.IndexOf(value)
    End Function

    Public Function Contains(ByVal value As WizardPage) As Boolean
        Return List.Contains(value)
    End Function

    ''' <summary>
    ''' Runs after the page is stored, so an Added handler can already find it with IndexOf. The
    ''' three handlers are hooked before Added fires.
    ''' </summary>
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        Dim page As WizardPage = CType(value, WizardPage)
        AddHandler page.NextButtonStateChange, AddressOf Page_NextButtonStateChange
        AddHandler page.BackButtonStateChange, AddressOf Page_BackButtonStateChange
        AddHandler page.FinishButtonStateChange, AddressOf Page_FinishButtonStateChange
        RaiseEvent Added(value)
        RaiseEvent Changed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Unhooks the same three handlers, so a removed page's button changes no longer reach the
    ''' wizard. ItemRemoved comes before Changed.
    ''' </summary>
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        Dim page As WizardPage = CType(value, WizardPage)
        RemoveHandler page.NextButtonStateChange, AddressOf Page_NextButtonStateChange
        RemoveHandler page.BackButtonStateChange, AddressOf Page_BackButtonStateChange
        RemoveHandler page.FinishButtonStateChange, AddressOf Page_FinishButtonStateChange
        RaiseEvent ItemRemoved(value, EventArgs.Empty)
        RaiseEvent Changed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The page is forwarded as the sender, so a listener can ignore changes from any page that is
    ''' not current.
    ''' </summary>
    Private Sub Page_NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent NextButtonStateChange(sender, bEnabled)
    End Sub

    Private Sub Page_BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent BackButtonStateChange(sender, bEnabled)
    End Sub

    Private Sub Page_FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent FinishButtonStateChange(sender, bEnabled)
    End Sub

End Class
