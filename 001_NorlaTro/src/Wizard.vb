Imports System.ComponentModel
Imports System.ComponentModel.Design

<Serializable(), Designer(GetType(WizardDesigner), GetType(IDesigner)), ToolboxItem(True)> _
Partial Public Class Wizard
    Inherits UserControl

    Sub New()
        MyBase.New()

        'This call is required by the VB.NET Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserMouse, True)
        Me.SetStyle(ControlStyles.ContainerControl, True)
        Me.SetStyle(ControlStyles.Selectable, True)
        ' These flags together paint through a back buffer to cut flicker; UpdateStyles then
        ' applies them.
        Me.SetStyle(ControlStyles.UserPaint Or
        ControlStyles.AllPaintingInWmPaint Or
        ControlStyles.DoubleBuffer, True)

        Me.UpdateStyles()
    End Sub

    Private WithEvents m_colPages As PageCollection = New PageCollection
    Private m_SelectedItem As WizardPage = Nothing
    Private m_lCurrentItem As Integer
    Private m_lStartItem As Integer
    Private m_sHelpTitle As String

    Public Event OnMoveNext(ByVal NextWizPanel As WizardPage)
    Public Event CancelClick()
    Public Event FinishClick()
    Public Event HelpClick()

    <System.ComponentModel.Description("Start page for the Wizard")> _
    Public Property StartItemIndex() As Integer
        Get
            Return m_lStartItem
        End Get
        Set(ByVal Value As Integer)

            m_lStartItem = Value

            If m_lStartItem >= Pages.Count Then

                'test that the property has a valid index
                'get the control, make sure this is a valid index
                m_lStartItem = Pages.Count - 1

            End If

            If m_lStartItem < 0 Then
                'get the control, make sure this is a valid index
                m_lStartItem = 0
            End If

            'set the current item to the current text item
            m_lCurrentItem = m_lStartItem

            SetPageProperties()
            Invalidate()

        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <System.ComponentModel.Description("Wizard page collection")> _
    Public Property Pages() As PageCollection
        Get
            ' This never returns Nothing. A fresh collection made here is not kept in m_colPages,
            ' so its events are not handled by this control.
            Return CType(IIf(m_colPages Is Nothing, New PageCollection, m_colPages), PageCollection)
        End Get
        Set(ByVal Value As PageCollection)
            ' Because m_colPages is WithEvents, assigning it moves the handlers to the new
            ' collection.
            m_colPages = Value
            Invalidate()
        End Set
    End Property
    <System.ComponentModel.Description("Current page - read only")> _
    Public ReadOnly Property CurrentPage() As WizardPage
        Get
            Return Pages(m_lCurrentItem)
        End Get
    End Property

    <System.ComponentModel.Description("Selected page")> _
    Friend Property SelectedPage() As WizardPage
        Get

            ' This ignores m_SelectedItem and always returns the page at the current index.
            Return Pages(m_lCurrentItem)

        End Get
        Set(ByVal Value As WizardPage)

            Try
                m_SelectedItem = Value
            Catch ex As Exception

            End Try

            Invalidate()

        End Set
    End Property
    <System.ComponentModel.Description("Wizard page collection")> _
    Public Property HelpTitle() As String
        Get
            Return m_sHelpTitle
        End Get
        Set(ByVal Value As String)
            m_sHelpTitle = Value
        End Set
    End Property

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click

        m_lCurrentItem = m_lCurrentItem + 1

        If m_lCurrentItem <= Pages.Count - 1 Then

            SetPageProperties()

            ' The event is raised after the layout and buttons are updated, so handlers see the
            ' new page already shown.
            RaiseEvent OnMoveNext(Pages(m_lCurrentItem))

            Invalidate()

        Else

            'not available
            m_lCurrentItem = Pages.Count - 1

            Invalidate()

        End If

    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click

        m_lCurrentItem = m_lCurrentItem - 1

        If m_lCurrentItem < 0 Then
            m_lCurrentItem = 0
        End If

        SetButtonStates()
        SetPageProperties()
        Invalidate()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RaiseEvent CancelClick()
        Invalidate()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        RaiseEvent HelpClick()
        Invalidate()
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        RaiseEvent FinishClick()
        Invalidate()
    End Sub

    Friend Sub SetPageProperties()

        Dim SelPage As WizardPage
        Try

            SetButtonStates()

            If Pages.Count > 0 Then

                For Each SelPage In Pages
                    ' Every page sits just below the logo, as wide as it, down to the help panel's
                    ' bottom (at the designer's scale 285x200 from y 50 to 250), so it stays clear
                    ' of the help panel at x 290 and the nav panel at y 255.
                    SelPage.Location = New Point(0, picLogo.Height)
                    SelPage.Size = New System.Drawing.Size(picLogo.Width, pnlHelp.Height - picLogo.Height)
                    ' Only the page at the current index is shown; all others are hidden.
                    SelPage.Visible = (m_lCurrentItem = Pages.IndexOf(SelPage))
                Next

                If CurrentPage IsNot Nothing Then
                    SelPage = CurrentPage
                    labTitle.Text = HelpTitle
                    labDescription.Text = SelPage.HelpText
                    labDescription.ForeColor = SystemColors.ControlText
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetButtonStates()

        cmdBack.Enabled = m_lCurrentItem > 0

        If DesignMode Then

            ' In the designer only Back and Next work, so pages can be browsed; the rest stay off.
            cmdNext.Enabled = m_lCurrentItem < Pages.Count - 1
            cmdBack.Enabled = m_lCurrentItem > 0
            cmdCancel.Enabled = False
            cmdFinish.Enabled = False
            cmdHelp.Enabled = False

        Else

            If Pages.Count > 0 Then
                If SelectedPage IsNot Nothing Then

                    ' With a start page later than the first, Back stays disabled on the start
                    ' page so the user cannot go before it. For example, with start 2, page 2 has
                    ' Back off and page 3 has it on only if that page's BackEnabled is set.
                    If m_lStartItem > 0 Then
                        cmdBack.Enabled = m_lCurrentItem > m_lStartItem And SelectedPage.BackEnabled
                    Else

                        cmdBack.Enabled = m_lCurrentItem > 0 And SelectedPage.BackEnabled

                    End If

                    cmdNext.Enabled = m_lCurrentItem < Pages.Count - 1 AndAlso SelectedPage.NextEnabled
                    ' Finish is offered only on the last page, and only if that page allows it.
                    cmdFinish.Enabled = m_lCurrentItem = Pages.Count - 1 AndAlso SelectedPage.FinishEnabled

                Else

                    ' With no current page, every button is disabled, including Cancel and Help.
                    cmdFinish.Enabled = False
                    cmdNext.Enabled = False
                    cmdBack.Enabled = False
                    cmdCancel.Enabled = False
                    cmdHelp.Enabled = False

                End If
            Else

                cmdFinish.Enabled = False
                cmdNext.Enabled = False
                cmdBack.Enabled = False
                cmdCancel.Enabled = False
                cmdHelp.Enabled = False

            End If
        End If

    End Sub

    Friend Sub EnsurePagesSynched()
        If DesignMode Then
            'This will cause the Undo/Redo smart tag transaction to be marked as "Dirty" in Visual Studio
            'If this call is not made, invoking the Undo command from the Edit menu may undo to the transaction
            'point immediately preceding the smart tag action and not undo the action you intended to undo.
            'Notice that there is no "OldValue" and "NewValue" passed to OnComponentChanged. If you attempt to
            'pass these values subsequent calls to Undo/Redo will result in corruption.

            ' Get Services
            Dim changeSrvc As IComponentChangeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)

            ' PropertyDescriptor is null. This form of the OnComponentChanged call will cause
            ' the Undo/Redo smart tag transaction to be marked as "Dirty". Notice that there is no
            ' "OldValue" and "NewValue" passed to OnComponentChanged. If you attempt to pass these values
            ' subsequent calls to Undo/Redo will result in corruption.
            changeSrvc.OnComponentChanged(Me, Nothing, Nothing, Nothing)

            changeSrvc = Nothing

            ' This selects the current page on the design surface so it gets the designer's focus.
            If SelectedPage IsNot Nothing Then

                Dim selSrvc As ISelectionService = CType(GetService(GetType(ISelectionService)), ISelectionService)

                Dim selcoll As ArrayList = New ArrayList
                selcoll.Add(SelectedPage)
                selSrvc.SetSelectedComponents(selcoll)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Puts the current page in front of the other pages, under the logo, help and nav panels.
    ''' </summary>
    Friend Sub SetZIndexes()
        If CurrentPage IsNot Nothing Then CurrentPage.BringToFront()
        pnlNav.BringToFront()
        pnlHelp.BringToFront()
        picLogo.BringToFront()
    End Sub

    ''' <summary>
    ''' After a page is removed, moves the current index back into the collection and lays the
    ''' pages and buttons out again.
    ''' </summary>
    Friend Sub ResetNavControls()
        If m_lCurrentItem > Pages.Count - 1 Then m_lCurrentItem = Pages.Count - 1
        If m_lCurrentItem < 0 Then m_lCurrentItem = 0
        SetPageProperties()
        SetZIndexes()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Scales the designer's minimum and maximum size with the control when the form scales to its
    ''' font, as the .NET Framework does; Mono's scaling keeps them, which cut the wizard's right side.
    ''' </summary>
    Protected Overrides Sub ScaleControl(ByVal factor As SizeF, ByVal specified As BoundsSpecified)
        Dim minSize As Size = MinimumSize, maxSize As Size = MaximumSize
        MinimumSize = Size.Empty
        MaximumSize = Size.Empty
        MyBase.ScaleControl(factor, specified)
        MinimumSize = New Size(CInt(minSize.Width * factor.Width), CInt(minSize.Height * factor.Height))
        MaximumSize = New Size(CInt(maxSize.Width * factor.Width), CInt(maxSize.Height * factor.Height))
    End Sub

    Private Sub m_colPages_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_colPages.Changed
        Try

            'Force the pages to be arrange properly for Move and Add
            'If in design time the selected page is not on focus
            SetPageProperties()
            EnsurePagesSynched()
            Invalidate()

        Catch ex As Exception
            'Throwing exception will cause control to be removed by Designer
            Throw ex
        End Try
    End Sub

    Private Sub m_colPages_Added(ByVal sender As Object) Handles m_colPages.Added

        Try

            If Not sender Is Nothing Then
                ' The page is hosted in this control only once, even if it is already a child.
                If Not Me.Controls.Contains(sender) Then
                    Me.Controls.Add(sender)
                End If

                If DesignMode Then
                    ' In the designer, the new page becomes current before the layout runs, so it
                    ' is the page shown for editing.
                    m_lCurrentItem = Pages.IndexOf(sender)
                End If
                SetPageProperties()
            End If

        Catch ex As Exception
            'Throwing exception will cause control to be removed by Designer
            Throw New Exception(ex.Message, ex)
        End Try

        Invalidate()

    End Sub

    Private Sub m_colPages_ItemRemoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_colPages.ItemRemoved

        Dim SelPage As WizardPage = sender

        Try
            If SelPage.Visible Then
                SelPage.Visible = False
            End If
            If Not SelPage Is Nothing Then
                Me.Controls.Remove(SelPage)
            End If

            If m_lCurrentItem > Pages.Count - 1 Then
                m_lCurrentItem = Math.Max(Pages.Count - 1, 0)
            End If
            SetPageProperties()

            ' Refresh repaints at once rather than queueing the repaint, so the removed page
            ' disappears immediately.
            Refresh()
        Catch ex As Exception
            'Throwing exception will cause control to be removed by Designer
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' A page's state change only touches the buttons while that page is current. Changes from
    ''' other pages take effect when SetButtonStates next runs during navigation.
    ''' </summary>
    Private Sub m_colPages_NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean) Handles m_colPages.NextButtonStateChange

        If sender Is CurrentPage Then
            cmdNext.Enabled = bEnabled
        End If

        Invalidate()

    End Sub

    Private Sub m_colPages_BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean) Handles m_colPages.BackButtonStateChange
        If sender Is CurrentPage Then
            cmdBack.Enabled = bEnabled
        End If
        Invalidate()
    End Sub

    Private Sub m_colPages_FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean) Handles m_colPages.FinishButtonStateChange

        If sender Is CurrentPage Then
            cmdFinish.Enabled = bEnabled
        End If

        Invalidate()

    End Sub

End Class
