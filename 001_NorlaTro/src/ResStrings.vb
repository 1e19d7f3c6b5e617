''' <summary>
''' The texts the WizardDesigner shows at design time.
''' </summary>
Friend Module ResStrings
    ''' <summary>
    ''' These are only display texts, so changing one alters what the designer shows, not how it
    ''' behaves. The two MESSAGE texts answer a remove with no page selected or no page left.
    ''' </summary>
    Friend Const DESIGNERVERB_ADDPAGE As String = "Add Page"
    Friend Const DESIGNERVERB_REMOVEPAGE As String = "Remove Page"
    Friend Const DESIGNERTRANSACTION_ADDPAGE As String = "Add Wizard Page"
    Friend Const DESIGNERTRANSACTION_REMOVEPAGE As String = "Remove Wizard Page"
    Friend Const DESIGNERPAGE_TITLE As String = "Page"
    Friend Const DESIGNERMESSAGE_PAGENOTSELECTED As String = "No page is selected."
    Friend Const DESIGNERMESSAGE_NOPAGEREMOVED As String = "The wizard has no page to remove."
End Module
