Imports System.ComponentModel

'***************************************************************************************************
''' <summary>
''' Instances of this class represent the individual pages of the Wizard control
''' </summary>
''' <remarks>
'''     You can add new WizardPages by dropping them into the your Wizard.
'''     While adding controls onto WizardPages, traditional getting-started steps apply.
'''     You can also change the following properties while working with this control:
'''         BackEnabled
'''         FinishEnabled
'''         HelpText
'''         NextEnabled
''' </remarks>
<Serializable(), ToolboxBitmap(GetType(WizardPage))> _
Public Class WizardPage

#Region "  Constructor  "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

#Region "  Internal Variables  "

    ' State variables
    Private m_bSelected As Boolean = False
    Private m_bVisible As Boolean = False

    ' simple properties
    Private m_sText As String = "Please add some Text"

    ' Wizard properties
    Private m_bNext As Boolean = False
    ''' <summary>
    ''' All three button flags start False, so a new page has Next, Back and Finish disabled until
    ''' they are set.
    ''' </summary>
    Private m_bBack As Boolean = False
    Private m_bFinish As Boolean = False

#End Region


#Region "  WizardPage Properties  "

    ''' <summary>
    ''' Help text for the invocating page
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Help text for the page")> _
    Public Property HelpText() As String
        Get
            ' Backed by its own field, not the GroupBox Text, so a new page returns the default
            ' help string.
            Return m_sText
        End Get
        Set(ByVal Value As String)
            m_sText = Value
            ' Raised on every set, even when the value is unchanged; the sender is this page.
            OnItemChanged(Me, New EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Is the next Button of the Wizard enabled for this page?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Next button is enabled")> _
    Public Property NextEnabled() As Boolean
        Get
            Return m_bNext
        End Get
        Set(ByVal Value As Boolean)
            m_bNext = Value
            ' The field is stored before the event, so a handler reading NextEnabled sees the new
            ' value.
            OnNextButtonStateChange(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Is the back Button of the Wizard enabled for this page?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Back button is enabled")> _
    Public Property BackEnabled() As Boolean
        Get
            Return m_bBack
        End Get
        Set(ByVal Value As Boolean)
            m_bBack = Value
            OnBackButtonStateChange(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Is the finish Button of the Wizard enabled for this page?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Finish button is enabled")> _
    Public Property FinishEnabled() As Boolean
        Get
            Return m_bFinish
        End Get
        Set(ByVal Value As Boolean)
            m_bFinish = Value
            OnFinishButtonStateChange(Me, Value)
        End Set
    End Property

#End Region

#Region "  WizardPage Events  "

    ' State and Property Change events
    Public Delegate Sub ItemChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Carries no detail of what changed; in this class only HelpText raises it.
    ''' </summary>
    Public Event ItemChanged As ItemChangedEventHandler
    ''' <summary>
    ''' Protected Friend lets the wizard in this assembly and derived pages raise it.
    ''' </summary>
    Protected Friend Sub OnItemChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Raises the ItemChanged event.
        RaiseEvent ItemChanged(sender, e)
    End Sub


    ''' <summary>
    ''' These handlers take the new enabled state as a Boolean instead of EventArgs.
    ''' </summary>
    Public Delegate Sub NextButtonStateChangeEventHandler(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event NextButtonStateChange As NextButtonStateChangeEventHandler
    ''' <summary>
    ''' With no subscribers RaiseEvent does nothing.
    ''' </summary>
    Protected Friend Sub OnNextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        ' Raises the Next button state OnNextButtonStateChange event.
        RaiseEvent NextButtonStateChange(sender, bEnabled)
    End Sub

    Public Delegate Sub BackButtonStateChangeEventHandler(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event BackButtonStateChange As BackButtonStateChangeEventHandler
    Protected Friend Sub OnBackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        ' Raises the Back button state change event.
        RaiseEvent BackButtonStateChange(sender, bEnabled)
    End Sub

    Public Delegate Sub FinishButtonStateChangeEventHandler(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event FinishButtonStateChange As FinishButtonStateChangeEventHandler
    Protected Friend Sub OnFinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        ' Raises the Finish button state change event.
        RaiseEvent FinishButtonStateChange(sender, bEnabled)
    End Sub

#End Region

End Class
