Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports System.CodeDom
Imports System.Collections
Imports System.Runtime.InteropServices

''' <summary>
''' Design-Time Support for the Wizard Control
''' </summary>
Public Class WizardDesigner : Inherits System.Windows.Forms.Design.ControlDesigner

    Private designerWizard As Wizard = Nothing

    ' our designer verbs
    Private _oDesignerVerbCollection As DesignerVerbCollection = Nothing
    ' Internal Variables
    Private m_bHostComponentSelected As Boolean

    ''' <summary>
    ''' Public constructor
    ''' </summary>
    Public Sub New()
        ' Created here, not in Initialize, because Initialize adds the verbs through the Verbs
        ' property, which returns this collection.
        MyBase.New()

        ' instantiate new verb collection
        _oDesignerVerbCollection = New DesignerVerbCollection()
    End Sub

    ''' <summary>
    ''' Sets the given component as the new component
    ''' </summary>
    ''' <param name="component"></param>
    Public Overrides Sub Initialize(ByVal component As IComponent)

        MyBase.Initialize(component)

        ' If the selection service is missing or the component is not a Wizard, the catch swallows
        ' the error and the verbs below are not added.
        Try
            Dim oSelectionService As System.ComponentModel.Design.ISelectionService = GetService(GetType(ISelectionService))
            ' add our event-handler
            AddHandler oSelectionService.SelectionChanged, AddressOf Selection_Changed

            designerWizard = CType(component, Wizard)

            ' add a new page
            Verbs.Add(New DesignerVerb(ResStrings.DESIGNERVERB_ADDPAGE, AddressOf Me.OnAddPage))
            ' remove currently selected page
            Verbs.Add(New DesignerVerb(ResStrings.DESIGNERVERB_REMOVEPAGE, AddressOf Me.OnRemovePage))

        Catch oEx As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lets the navigation buttons of the Wizard receive mouse clicks at design time
    ''' </summary>
    ''' <param name="point"></param>
    ''' <returns></returns>
    Protected Overrides Function GetHitTest(ByVal point As Point) As Boolean

        ' The point arrives in screen coordinates and is mapped into pnlNav's client area.
        ' Returning True hands the click to the control so a navigation button works at design
        ' time; other clicks stay with the designer.
        Dim oButton As Button = CType(designerWizard.pnlNav.GetChildAtPoint(designerWizard.pnlNav.PointToClient(point)), Button)
        If oButton IsNot Nothing Then Return True

        Return False

    End Function

    ''' <summary>
    ''' When selecting another layer l.e. another WizardPage, change the selected Page of the Wizard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Selection_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            Dim oSelectionService As System.ComponentModel.Design.ISelectionService = GetService(GetType(ISelectionService))

            Dim tp As WizardPage
            Dim bWizardPageSelected As Boolean = False
            If oSelectionService Is Nothing Then Exit Sub

            For Each tp In designerWizard.Pages
                If oSelectionService.GetComponentSelected(tp) Then bWizardPageSelected = True
            Next

            ' Exits only when no page is selected now and none was before. Every other case
            ' repaints, so moving the selection off a page also redraws once.
            If (bWizardPageSelected = m_bHostComponentSelected) AndAlso (Not bWizardPageSelected) Then Exit Sub

            m_bHostComponentSelected = bWizardPageSelected

            designerWizard.Invalidate()

        Catch oEx As Exception

            Throw oEx

        End Try

    End Sub

    ' associate all subordinate wizardpages with this designer
    Public Overrides ReadOnly Property AssociatedComponents() As ICollection
        Get
            ' Listing the pages here makes designer operations on the wizard, such as copy,
            ' include its pages.
            Return designerWizard.Pages
        End Get
    End Property

    ''' <summary>
    ''' Our verbs
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComVisible(True)> _
    Public Overrides ReadOnly Property Verbs() As System.ComponentModel.Design.DesignerVerbCollection
        Get
            ' During Initialize the first Verbs.Add reads this property while the collection holds
            ' fewer than two verbs, so index 1 throws; the empty catch lets Initialize still add
            ' the verbs.
            Try
                ' disable "Remove Page" verb when our Wizard has no pages (and vice versa)
                If designerWizard.Pages.Count = 0 Then
                    ' Index 1 is Remove Page because Initialize adds Add Page first; keep that
                    ' order.
                    _oDesignerVerbCollection(1).Enabled = False
                Else
                    _oDesignerVerbCollection(1).Enabled = True
                End If

            Catch oEx As Exception

            End Try

            ' Always the same collection instance, so the enable state set above reaches the
            ' caller.
            Return _oDesignerVerbCollection

        End Get
    End Property

    ''' <summary>
    ''' Add a page to the Wizard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Friend Sub OnAddPage(ByVal sender As Object, ByVal e As EventArgs)

        Dim oTransaction As System.ComponentModel.Design.DesignerTransaction = Nothing

        Try

            Dim oDesignerHost As System.ComponentModel.Design.IDesignerHost = GetService(GetType(IDesignerHost))
            Dim oIComponentChangeService As System.ComponentModel.Design.IComponentChangeService = GetService(GetType(IComponentChangeService))
            oTransaction = oDesignerHost.CreateTransaction(ResStrings.DESIGNERTRANSACTION_ADDPAGE)

            ' Raised before Pages changes so undo and serialization can record the prior state;
            ' OnComponentChanged closes the pair.
            oIComponentChangeService.OnComponentChanging(designerWizard, Nothing)

            ' CreateComponent sites the page in the designer container, which names it and
            ' includes it in serialization.
            Dim wp As WizardPage = oDesignerHost.CreateComponent(GetType(WizardPage))

            'check if page with this name exists
            Dim sName As String = ResStrings.DESIGNERPAGE_TITLE
            For i As Integer = 1 To 255 'can not have more
                Do While ContainsWizardPage(sName & i.ToString)
                    'get the next available number so when we add a page we do not get name collisions
                    Math.Min(Threading.Interlocked.Increment(i), i - 1)
                Loop
                Exit For
            Next
            wp.Text = ""

            Dim Result As Integer = designerWizard.Pages.Add(wp)

            oIComponentChangeService.OnComponentChanged(designerWizard, Nothing, Nothing, Nothing)

            ' Commit makes the whole add one undo step; repainting follows it.
            oTransaction.Commit()

            ' True repaints the child controls as well.
            designerWizard.Invalidate(True)

            designerWizard.SetZIndexes()

        Catch oEx As Exception

            If oTransaction IsNot Nothing Then oTransaction.Cancel()
            Throw oEx

        End Try


    End Sub

    ''' <summary>
    ''' Removes the currently effective page from our Wizard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Friend Sub OnRemovePage(ByVal sender As Object, ByVal e As EventArgs)

        Dim oDesignerTransaction As System.ComponentModel.Design.DesignerTransaction = Nothing

        Try

            Dim oIDesignerHost As System.ComponentModel.Design.IDesignerHost = GetService(GetType(IDesignerHost))
            Dim oIComponentChangeService As System.ComponentModel.Design.IComponentChangeService = GetService(GetType(IComponentChangeService))
            Dim oISelectionService As System.ComponentModel.Design.ISelectionService = GetService(GetType(ISelectionService))

            ' Get current selection (page), should not be nothing
            Dim currentPage As WizardPage = designerWizard.SelectedPage
            If currentPage Is Nothing Then
                MsgBox(ResStrings.DESIGNERMESSAGE_PAGENOTSELECTED)
                Exit Sub
            End If

            ' The transaction opens only after the empty-selection check, so the early exit leaves
            ' none open.
            oDesignerTransaction = oIDesignerHost.CreateTransaction(ResStrings.DESIGNERTRANSACTION_REMOVEPAGE)

            ' notify component change service that we are about to change a component, raises the ComponentChanging event
            oIComponentChangeService.OnComponentChanging(designerWizard, Nothing)

            ' The page leaves Pages before DestroyComponent, so the collection never holds a
            ' destroyed page.
            designerWizard.Pages.Remove(currentPage)
            oIDesignerHost.DestroyComponent(currentPage)

            ' notify component change service that we are done changing the component, raises the ChangedChanged event
            oIComponentChangeService.OnComponentChanged(designerWizard, Nothing, Nothing, Nothing)

            oDesignerTransaction.Commit()

            ' When no pages are left the navigation controls are not reset.
            If designerWizard.Pages.Count > 0 Then
                designerWizard.ResetNavControls()
            End If

        Catch oEx As Exception
            If oDesignerTransaction IsNot Nothing Then oDesignerTransaction.Cancel()
            ' Errors here are shown as messages, not rethrown. An empty Pages collection gets the
            ' fixed no-page message.
            If (designerWizard.Pages.Count <= 0) Then
                MsgBox(ResStrings.DESIGNERMESSAGE_NOPAGEREMOVED, MsgBoxStyle.Information, Application.ProductName)
            Else
                MsgBox(oEx.Message, MsgBoxStyle.Information, Application.ProductName)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Checks whether the Pages collection holds a page with the given text
    ''' </summary>
    ''' <param name="name"></param>
    Public Function ContainsWizardPage(ByVal name As String) As Boolean

        ' Before Initialize assigns the wizard this returns False.
        If designerWizard Is Nothing Then Return False

        Dim oPage As WizardPage
        For Each oPage In designerWizard.Pages

            If oPage.Text = name Then
                Return True
            End If

        Next

        Return False

    End Function
End Class
