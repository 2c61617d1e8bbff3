''' <summary>
''' Holds one wizard page's settings: its help text, whether the Next, Back and Finish buttons are
''' enabled, and a scaling flag. Each setter except PageScaled stores the value and then raises a
''' matching event through a Protected Friend On method. A listener therefore learns the new state
''' right after the field changes.
''' </summary>
<Serializable(), ToolboxBitmap(GetType(WizardPage))> Public Class WizardPage
    Private m_bSelected As Boolean = False
    Private m_bVisible As Boolean = False
    ''' <summary>
    ''' Backing field of HelpText, which starts as WizardPage.
    ''' </summary>
    Private m_sText As String = "WizardPage"
    Private m_bNext As Boolean = False
    Private m_bBack As Boolean = False
    Private m_bFinish As Boolean = False
    Private m_bScaled As Boolean = False

    ''' <summary>
    ''' Raised by the HelpText setter, with the page as sender.
    ''' </summary>
    Public Event ItemChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Each button event carries the page and the new enabled value. The matching setter raises it
    ''' even when the value has not changed.
    ''' </summary>
    Public Event NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
    Public Event FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)

    Public Sub New()
        ' This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    <System.ComponentModel.Description("Help text for the page")> _
    Public Property HelpText() As String
        Get
            Return m_sText
        End Get
        Set(ByVal Value As String)
            m_sText = Value
            OnItemChanged(Me, New EventArgs())
        End Set
    End Property

    <System.ComponentModel.Description("Next button is enabled")> _
    Public Property NextEnabled() As Boolean
        Get
            Return m_bNext
        End Get
        Set(ByVal Value As Boolean)
            ' Changing Next button state
            m_bNext = Value
            OnNextButtonStateChange(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Setting this raises no event, so listeners only see the new value when they read it.
    ''' </summary>
    <System.ComponentModel.Description("page Scaled")> _
    Public Property PageScaled() As Boolean
        Get
            Return m_bScaled
        End Get
        Set(ByVal Value As Boolean)
            ' scaling based on page
            m_bScaled = Value
        End Set
    End Property

    <System.ComponentModel.Description("Back button is enabled")> _
    Public Property BackEnabled() As Boolean
        Get
            Return m_bBack
        End Get
        Set(ByVal Value As Boolean)
            ' Changing Back button state
            m_bBack = Value
            OnBackButtonStateChange(Me, Value)
        End Set
    End Property

    <System.ComponentModel.Description("Finish button is enabled")> _
    Public Property FinishEnabled() As Boolean
        Get
            Return m_bFinish
        End Get
        Set(ByVal Value As Boolean)
            ' Changing Finish button state
            m_bFinish = Value
            OnFinishButtonStateChange(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Protected Friend, so code in the same assembly can raise ItemChanged with any sender, not
    ''' only this page.
    ''' </summary>
    Protected Friend Sub OnItemChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' notifying parent based on page change
        RaiseEvent ItemChanged(sender, e)
    End Sub

    Protected Friend Sub OnNextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        RaiseEvent NextButtonStateChange(sender, bEnabled)
    End Sub

    Protected Friend Sub OnBackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        ' Changing Back button state
        RaiseEvent BackButtonStateChange(sender, bEnabled)
    End Sub

    Protected Friend Sub OnFinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
        ' Changing Finish button state
        RaiseEvent FinishButtonStateChange(sender, bEnabled)
    End Sub
End Class
