Imports NorlaTro

''' <summary>
''' Tests a Wizard control by clicking its Next, Back, Finish and Cancel buttons with PerformClick,
''' then checking which page is current and visible, the help labels and which buttons are enabled.
''' A nested form builds three pages, logs each OnMoveNext page and counts FinishClick and
''' CancelClick, so the tests can check the events. Further tests cover a start index past the last
''' page, layout on a form scaled to a larger font, and the designer verbs that add and remove
''' pages.
''' </summary>
Public Class WizardTests

    ''' <summary>
    ''' A form holding a Wizard of three pages, wired as the wizard dialogs of FenlaNia wire theirs.
    ''' </summary>
    Private Class ThreePageForm
        Inherits Form
        ''' <summary>
        ''' WithEvents lets the Handles clauses below bind to this wizard's events.
        ''' </summary>
        Public WithEvents MainWizard As New Wizard
        ''' <summary>
        ''' The array keeps each page, so tests can compare the wizard's current page by reference
        ''' with Assert.Same.
        ''' </summary>
        Public ReadOnly Pages() As WizardPage = {New WizardPage, New WizardPage, New WizardPage}
        Public Moves As New List(Of WizardPage)
        Public Finished, Cancelled As Integer

        Public Sub New()
            ' Pages are added in order, so the wizard's index matches the array index. For i = 0,
            ' Next is on and Back off; for i = 2, Next is off and Back on; help texts run "Step 1"
            ' to "Step 3".
            For i As Integer = 0 To 2
                Pages(i).HelpText = "Step " & (i + 1)
                Pages(i).NextEnabled = i < 2
                Pages(i).BackEnabled = i > 0
                MainWizard.Pages.Add(Pages(i))
            Next
            MainWizard.HelpTitle = "Three steps"
            Controls.Add(MainWizard)
        End Sub

        ''' <summary>
        ''' Logs the page passed to the event, so the test can check the order of moves.
        ''' </summary>
        Private Sub MainWizard_OnMoveNext(ByVal page As WizardPage) Handles MainWizard.OnMoveNext
            Moves.Add(page)
        End Sub
        Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
            Finished += 1
        End Sub
        Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
            Cancelled += 1
        End Sub
    End Class

    <Fact>
    Public Sub NextBackFinishAndCancelFollowThePages()
        Using f As New ThreePageForm
            f.Show()
            Dim w As Wizard = f.MainWizard
            ' The form is shown first, then index 0 selects the first page and sets the labels and
            ' buttons from it.
            w.StartItemIndex = 0
            Assert.Same(f.Pages(0), w.CurrentPage)
            Assert.True(f.Pages(0).Visible)
            Assert.False(f.Pages(1).Visible)
            Assert.Equal("Step 1", w.labDescription.Text)
            Assert.Equal("Three steps", w.labTitle.Text)
            Assert.False(w.cmdBack.Enabled)
            Assert.False(w.cmdFinish.Enabled)

            ' Two clicks move from page 0 to page 2, and each move raises OnMoveNext once.
            w.cmdNext.PerformClick()
            w.cmdNext.PerformClick()
            Assert.Same(f.Pages(2), w.CurrentPage)
            Assert.Equal(New WizardPage() {f.Pages(1), f.Pages(2)}, f.Moves.ToArray())
            Assert.Equal("Step 3", w.labDescription.Text)
            Assert.False(w.cmdNext.Enabled)
            ' The last page asks for Finish only once its input is complete.
            Assert.False(w.cmdFinish.Enabled)
            ' Setting FinishEnabled on the shown page updates the Finish button at once.
            f.Pages(2).FinishEnabled = True
            Assert.True(w.cmdFinish.Enabled)

            w.cmdBack.PerformClick()
            Assert.Same(f.Pages(1), w.CurrentPage)
            Assert.True(f.Pages(1).Visible)
            Assert.False(f.Pages(2).Visible)
            Assert.False(w.cmdFinish.Enabled)
            ' A state change of a page that is not shown leaves the buttons alone.
            f.Pages(2).NextEnabled = True
            Assert.True(w.cmdNext.Enabled)
            f.Pages(0).NextEnabled = False
            Assert.True(w.cmdNext.Enabled)

            ' This returns to page 2, whose FinishEnabled is still True, so one Finish click
            ' counts once.
            w.cmdNext.PerformClick()
            w.cmdFinish.PerformClick()
            w.cmdCancel.PerformClick()
            Assert.Equal(1, f.Finished)
            Assert.Equal(1, f.Cancelled)
        End Using
    End Sub

    <Fact>
    Public Sub AStartIndexPastTheLastPageShowsTheLastPage()
        Using f As New ThreePageForm
            f.Show()
            ' Five is past the last index of 2, and the test expects the wizard to clamp to the
            ' last page.
            f.MainWizard.StartItemIndex = 5
            Assert.Same(f.Pages(2), f.MainWizard.CurrentPage)
            Assert.True(f.Pages(2).Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AFormScaledToALargerFontShowsTheWholeWizard()
        Using f As New ThreePageForm
            ' As the dialogs' designers set them: a fixed wizard size on a form scaling to its font.
            f.MainWizard.MaximumSize = New Drawing.Size(460, 290)
            f.MainWizard.MinimumSize = New Drawing.Size(460, 290)
            f.AutoScaleDimensions = New Drawing.SizeF(6.0F, 13.0F)
            f.AutoScaleMode = AutoScaleMode.Font
            f.Font = New Drawing.Font(f.Font.FontFamily, 12.0F)
            f.Show()
            Dim w As Wizard = f.MainWizard
            w.cmdNext.PerformClick()
            Assert.True(w.Width > 460)
            Assert.True(w.cmdFinish.Right <= w.pnlNav.Width AndAlso w.pnlHelp.Right <= w.Width)
            ' The page should sit at x 0 under the logo, as wide as the logo and reaching the help
            ' panel's bottom.
            Assert.Equal(New Drawing.Rectangle(0, w.picLogo.Bottom, w.picLogo.Width, w.pnlHelp.Bottom - w.picLogo.Bottom), f.Pages(1).Bounds)
        End Using
    End Sub

    ''' <summary>At design time the wizard's designer adds a page with its first verb and removes the
    ''' selected page with its second.</summary>
    <Fact>
    Public Sub DesignerVerbsAddAndRemovePages()
        ' A Form root on a design surface gives the created Wizard its designer and verbs.
        Using surface As New System.ComponentModel.Design.DesignSurface(GetType(Form))
            Dim host = CType(surface.GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost)
            Dim wiz = CType(host.CreateComponent(GetType(Wizard)), Wizard)
            Dim verbs = host.GetDesigner(wiz).Verbs
            verbs(0).Invoke()
            verbs(0).Invoke()
            Assert.Equal(2, wiz.Pages.Count)
            Dim second As WizardPage = wiz.Pages(1)
            wiz.cmdNext.PerformClick()   ' the designer lets the Next button be clicked
            ' After Next, the second page is selected, so this verb removes that page.
            verbs(1).Invoke()
            Assert.Equal(1, wiz.Pages.Count)
            Assert.False(wiz.Pages.Contains(second))
        End Using
    End Sub

End Class
