''' <summary>
''' The pages of a Wizard. It hosts the pages' own events so the Wizard handles them in one place.
''' </summary>
<Serializable()> _
Public Class PageCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Changed is raised whenever a contained page raises ItemChanged, passing on that page's own
    ''' sender and arguments.
    ''' </summary>
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Added(ByVal sender As Object)
    Public Event ItemRemoved(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' The three button events pass on a page's request to enable or disable a wizard button;
    ''' sender is the page, not this collection.
    ''' </summary>
    Public Event NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)

    ''' <summary>
    ''' The page at the index, or Nothing when the index is outside the collection.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As WizardPage
        Get
            ' An index outside the collection returns Nothing instead of throwing. For example,
            ' with three pages, Item(-1) and Item(3) both give Nothing, so callers must check for
            ' it.
            If index < 0 OrElse index >= List.Count Then Return Nothing
            Return CType(List(index), WizardPage)
        End Get
    End Property

    Public Function Add(ByVal page As WizardPage) As Integer
        ' List.Add goes through CollectionBase, which calls OnInsertComplete, so the page's events
        ' are hooked without extra code here; the result is the new page's index.
        Return List.Add(page)
    End Function

    Public Sub AddRange(ByVal pages() As WizardPage)
        ' Each page goes through Add, so each gets its handlers and raises Added in array order.
        For Each page As WizardPage In pages
            Add(page)
        Next
    End Sub

    Public Sub Remove(ByVal page As WizardPage)
        ' Removal through List calls OnRemoveComplete, which unhooks the page's events before
        ' ItemRemoved is raised.
        List.Remove(page)
    End Sub

    Public Function IndexOf(ByVal page As WizardPage) As Integer
        Return List.IndexOf(page)
    End Function

    Public Function Contains(ByVal page As WizardPage) As Boolean
        Return List.Contains(page)
    End Function

    ''' <summary>
    ''' Hooking here rather than in Add covers every insertion made through List. A page added twice
    ''' gets a second set of handlers, so its events are passed on twice until one copy is removed.
    ''' </summary>
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        Dim page As WizardPage = CType(value, WizardPage)
        AddHandler page.ItemChanged, AddressOf Page_ItemChanged
        AddHandler page.NextButtonStateChange, AddressOf Page_NextButtonStateChange
        AddHandler page.BackButtonStateChange, AddressOf Page_BackButtonStateChange
        AddHandler page.FinishButtonStateChange, AddressOf Page_FinishButtonStateChange
        RaiseEvent Added(page)
    End Sub

    ''' <summary>
    ''' The AddressOf targets must match those in OnInsertComplete, or RemoveHandler leaves the page
    ''' wired to this collection.
    ''' </summary>
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        Dim page As WizardPage = CType(value, WizardPage)
        RemoveHandler page.ItemChanged, AddressOf Page_ItemChanged
        RemoveHandler page.NextButtonStateChange, AddressOf Page_NextButtonStateChange
        RemoveHandler page.BackButtonStateChange, AddressOf Page_BackButtonStateChange
        RemoveHandler page.FinishButtonStateChange, AddressOf Page_FinishButtonStateChange
        RaiseEvent ItemRemoved(page, EventArgs.Empty)
    End Sub

    Private Sub Page_ItemChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Changed(sender, e)
    End Sub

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
