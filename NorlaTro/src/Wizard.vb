Imports System.ComponentModel.Design

''' <summary>
''' WizardDesigner supplies the design-time page editing.
''' </summary>
<System.ComponentModel.Designer(GetType(WizardDesigner), GetType(System.ComponentModel.Design.IDesigner)), _
System.ComponentModel.ToolboxItem(True), _
Serializable()> _
Public Class Wizard
    Inherits System.Windows.Forms.UserControl

    Private WithEvents m_colPages As New PageCollection 'Collection of WizardPanels that comprise our wizard
    Private m_SelectedItem As WizardPage = Nothing 'The Selected item: Used for Wizard DesignTime support
    Private m_lCurrentItem As Integer 'Holds the index to the Current Page
    Private m_lStartItem As Integer 'Holds the index to the Page to start from when the wizard is started
    Private m_sHelpTitle As String 'The help title for the Wizard page
    Public scaleFactor As Single    'holds the screen scaling factor
    Private bResized As Boolean     'if true, resizing has already been done

#Region " Friends "
    Friend Sub GetScaleFactor()

        Dim dpix, dpiy As Single
        Dim ScreenDPI As Integer
        Dim g As Graphics

        ' Get screen dpi settings
        Try
            g = Me.CreateGraphics()
            Try
                dpix = g.DpiX
                dpiy = g.DpiY
            Finally
                g.Dispose()
            End Try
            ScreenDPI = CType(dpix, Integer)

            If ScreenDPI <> 96 Then
                ' Pages are designed at 96 DPI, so the factor is the screen DPI over 96: 120 DPI
                ' gives 1.25, 144 DPI gives 1.5. Only DpiX is used, for both axes.
                scaleFactor = ScreenDPI / 96.0F
            Else
                scaleFactor = 1
            End If

        Catch ex As Exception
            ' shouldn't reach here, just default to 100% size
            scaleFactor = 1
        End Try

    End Sub

#End Region

#Region " Events "

    Public Event OnMoveNext(ByVal NextWizPanel As WizardPage)
    Public Event OnMoveBack(ByVal PrevWizPanel As WizardPage)
    Public Event CancelClick()
    Public Event FinishClick()
    Public Event HelpClick()

#End Region

#Region " Control Properties "

    <System.ComponentModel.Description("Start page for the Wizard")> _
    Public Property StartItemIndex() As Integer

        Get
            Return m_lStartItem
        End Get

        Set(ByVal Value As Integer)
            ' The value is clamped to 0..Count-1. With no pages, -1 becomes 0. Setting it also
            ' makes the start page current.
            m_lStartItem = Value
            If m_lStartItem >= Pages.Count Then
                m_lStartItem = Pages.Count - 1
            End If
            If m_lStartItem < 0 Then
                m_lStartItem = 0
            End If
            m_lCurrentItem = m_lStartItem

            BeginItemSelection("")
            Me.Invalidate()
        End Set

    End Property

    <System.ComponentModel.Description("Wizard page collection"), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute( _
            System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property Pages() As PageCollection

        Get
            ' When the field is Nothing, a new empty collection is returned on each call and not
            ' stored. Anything added to it is lost.
            Return IIf(m_colPages Is Nothing, New PageCollection, m_colPages)
        End Get

        Set(ByVal Value As PageCollection)
            ' Because the field is WithEvents, assigning it moves the handlers below to the new
            ' collection. Pages already in Controls are not removed.
            m_colPages = Value
            Me.Invalidate()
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
            Return Pages(m_lCurrentItem)
        End Get
        Set(ByVal Value As WizardPage)
            Try
                m_SelectedItem = Value
                If Pages.IndexOf(Value) >= 0 Then
                    m_lCurrentItem = Pages.IndexOf(Value)
                    BeginItemSelection("")
                End If
            Catch ex As Exception
                'do nothing
            End Try
            Me.Invalidate()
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

#End Region

#Region " Control Methods/Events"

    Public Sub New()

        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Initialize our control. We have to do it here because most of 
        ' our methods here depend on Windows Forms machinery that may not be there
        ' when things like the constructor get called.
        GetScaleFactor() ' scale for dpi settings
        bResized = False ' no resizing has been done yet

        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserMouse, True)
        Me.SetStyle(ControlStyles.ContainerControl, True)
        Me.SetStyle(ControlStyles.Selectable, True)
        ' Double buffering, so the frequent Invalidate calls do not flicker.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        ' Finally apply our changes
        Me.UpdateStyles()

    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click

        ' On the last page the index is clamped back, and OnMoveNext is not raised.
        m_lCurrentItem = m_lCurrentItem + 1
        If m_lCurrentItem <= Pages.Count - 1 Then
            BeginItemSelection("")
            'Raise the event to notify the user that the next page is loaded
            RaiseEvent OnMoveNext(Pages(m_lCurrentItem))
            Me.Invalidate()
        Else
            m_lCurrentItem = Pages.Count - 1
            Me.Invalidate()
        End If

    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click

        ' Move to the previous page of the wizard
        m_lCurrentItem = m_lCurrentItem - 1
        If m_lCurrentItem < 0 Then ' make sure we don't overstep bounds
            m_lCurrentItem = 0
        End If
        ' Raise the event to notify the user that the previous page is loaded
        RaiseEvent OnMoveBack(Pages(m_lCurrentItem))
        ' Do Page initialization -- make appropriate controls visible and invisible
        EnableDisableButtons()
        BeginItemSelection("")
        Me.Invalidate()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RaiseEvent CancelClick()
        Me.Invalidate()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        RaiseEvent HelpClick()
        Me.Invalidate()
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        RaiseEvent FinishClick()
        Me.Invalidate()
    End Sub

    Friend Sub BeginItemSelection(ByVal caller As String)

        Try
            EnableDisableButtons()

            If Pages.Count > 0 Then
                Dim wTemp As WizardPage ' temp page

                For Each wTemp In Pages
                    ' Every page is reset to the 285x200 page area on each selection. Only the
                    ' page at the current index stays visible.
                    wTemp.Size = New System.Drawing.Size(285, 200)
                    wTemp.Visible = (m_lCurrentItem = Pages.IndexOf(wTemp))
                Next wTemp

                If Not (CurrentPage Is Nothing) Then
                    Dim wPanel As WizardPage
                    wPanel = CurrentPage

                    If Me.DesignMode = False Then
                        ' only do this scaling once so do not do
                        ' it if the screen scale has already been set
                        If scaleFactor <> 1 Then
                            wPanel.AutoSize = True
                            wPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink
                            ' Pages with a blank Name are never scaled.
                            If Trim(wPanel.Name) <> "" Then
                                ' Scale multiplies the page's current size, so the PageScaled flag
                                ' limits each page to one scaling. A second pass at 1.25 would
                                ' give 1.5625.
                                If Not wPanel.PageScaled Then
                                    ' scale, and only scale once!! and set the location as well
                                    wPanel.Scale(New System.Drawing.SizeF(scaleFactor, scaleFactor))
                                    wPanel.PageScaled = True
                                    ' Pages sit below the 50-pixel banner, so the top offset
                                    ' scales too: at 1.5 the page starts at y = 75.
                                    wPanel.Location = New System.Drawing.Point(0, CInt(System.Math.Round(50 * scaleFactor, 0)))
                                End If
                            End If
                        End If
                    End If

                    labTitle.Text = HelpTitle ' m_sHelpTitle
                    labDescription.Text = wPanel.HelpText
                    labDescription.ForeColor = SystemColors.ControlText

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Hooks the page collection again after the designer added a page, and shows the current page.
    ''' </summary>
    Friend Sub AssembleHandlers()
        Dim colPages As PageCollection = m_colPages
        m_colPages = colPages
        BeginItemSelection("")
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Makes the page with that caption or name current; the first page when none has it.
    ''' </summary>
    Friend Sub SetActivePage(ByVal sName As String)
        m_lCurrentItem = 0
        For i As Integer = 0 To Pages.Count - 1
            If Pages(i).Text = sName OrElse Pages(i).Name = sName Then
                m_lCurrentItem = i
                Exit For
            End If
        Next
        BeginItemSelection("")
        Me.Invalidate()
    End Sub

    Private Sub EnableDisableButtons()

        cmdBack.Enabled = m_lCurrentItem > 0 'If we are on the first page, disable the ability to go back

        If Me.DesignMode = True Then
            ' At design time Next and Back follow position only, so the designer can step through
            ' pages. Cancel, Finish and Help stay off.
            cmdNext.Enabled = m_lCurrentItem < Pages.Count - 1 ' If we are on the last page, disable the ability to move forward
            cmdBack.Enabled = m_lCurrentItem > 0 'If we are on the first page, disable the ability to go back
            cmdCancel.Enabled = False ' We want to disable these routines at design time 
            cmdFinish.Enabled = False
            cmdHelp.Enabled = False
            Exit Sub
        End If

        If Pages.Count > 0 Then
            If Not (SelectedPage Is Nothing) Then
                If m_lStartItem > 0 Then
                    ' With a start page after the first, Back is disabled on the start page, so
                    ' the user cannot move before it.
                    cmdBack.Enabled = m_lCurrentItem > m_lStartItem And SelectedPage.BackEnabled
                Else
                    cmdBack.Enabled = m_lCurrentItem > 0 And SelectedPage.BackEnabled
                End If

                cmdNext.Enabled = m_lCurrentItem < Pages.Count - 1 AndAlso SelectedPage.NextEnabled
                ' Finish is only available on the last page, and then only if that page allows it.
                cmdFinish.Enabled = m_lCurrentItem = Pages.Count - 1 AndAlso SelectedPage.FinishEnabled
            Else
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


    End Sub

    Friend Sub SelectPageInDesigner()

        If Me.DesignMode = True Then

            Dim cc As IComponentChangeService
            cc = GetService(GetType(IComponentChangeService))
            ' With Nothing as the member, this tells the designer the whole wizard changed, so it
            ' is serialized again.
            cc.OnComponentChanged(Me, Nothing, Nothing, Nothing)
            cc = Nothing

            ' Now alert the hosting environment -- sited components change at Design Time
            If Not (SelectedPage Is Nothing) Then
                Dim sc As ISelectionService
                sc = GetService(GetType(ISelectionService))
                Dim sVals As New ArrayList
                sVals.Add(SelectedPage)
                ' Makes the current page the designer's selection, so its properties show for
                ' editing.
                sc.SetSelectedComponents(sVals)
            End If
        End If
    End Sub

    Private Sub colPages_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_colPages.Changed

        Try
            BeginItemSelection("")
            SelectPageInDesigner()
            Me.Invalidate()
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub colPages_Added(ByVal value As Object) Handles m_colPages.Added

        Try
            'Make sure I add the new WizardPage to the Wizard Control's collection
            If Not value Is Nothing Then
                ' Guards against adding the same page to Controls twice.
                If Me.Controls.Contains(CType(value, System.Windows.Forms.Control)) = False Then
                    Me.Controls.Add(CType(value, System.Windows.Forms.Control))
                End If
                'Was I added though the designtime interface Or through code?
                If (Me.DesignMode) = True Then
                    ' A page added in the designer becomes current so it is shown for editing.
                    ' Pages added from code leave the current index unchanged.
                    m_lCurrentItem = Pages.IndexOf(CType(value, WizardPage))
                End If
                BeginItemSelection("")
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
        Me.Invalidate()

    End Sub

    Private Sub colPages_RemovedItem(ByVal sender As Object, ByVal e As EventArgs) Handles m_colPages.ItemRemoved

        Dim wp As WizardPage
        ' The sender is the page that was removed.
        wp = CType(sender, WizardPage)

        Try
            'Hide this item
            If wp.Visible = True Then
                wp.Visible = False
            End If
            ' The controls doesn't seem to recognize the change when using 
            ' the IComponentChangeService; therefore, we have to actually 
            ' forcefully change the collection ourselves
            If Not wp Is Nothing Then Me.Controls.Remove(wp)
            Me.Refresh()

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    Private Sub colPages_NextButtonStateChange(ByVal sender As Object, ByVal Value As Boolean) Handles m_colPages.NextButtonStateChange

        ' State changes from pages that are not current are ignored here. EnableDisableButtons
        ' reads their flags once they become current.
        If sender Is CurrentPage Then
            cmdNext.Enabled = Value
        End If
        Me.Invalidate()

    End Sub

    Private Sub colPages_BackButtonStateChange(ByVal sender As Object, ByVal Value As Boolean) Handles m_colPages.BackButtonStateChange

        If sender Is CurrentPage Then
            cmdBack.Enabled = Value
        End If
        Me.Invalidate()

    End Sub

    Private Sub colPages_FinishButtonStateChange(ByVal sender As Object, ByVal Value As Boolean) Handles m_colPages.FinishButtonStateChange

        If sender Is CurrentPage Then
            cmdFinish.Enabled = Value
        End If
        Me.Invalidate()

    End Sub

#End Region

End Class '//End Wizard Control
