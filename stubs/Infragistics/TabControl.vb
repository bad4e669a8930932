' Stand-in for Infragistics.Win.UltraWinTabControl (Infragistics NetAdvantage, commercial, not available
' here): a keyed tab control on System.Windows.Forms.TabControl. Each UltraTab shows its TabPage
' (an UltraTabPageControl) while Visible; SelectedTab reads and picks the shown tab, and a change of the
' shown tab raises ActiveTabChanged.

Namespace Infragistics.Win.UltraWinTabControl

    Public Class UltraTabPageControl
        Inherits System.Windows.Forms.TabPage

        ''' <summary>The tab this page belongs to.</summary>
        Friend Tab As UltraTab
    End Class

    ''' <summary>Holds controls shown on every tab; kept by the tab control, not shown as a tab.</summary>
    Public Class UltraTabSharedControlsPage
        Inherits System.Windows.Forms.Panel
    End Class

    Public Class UltraTab
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _tabPage As UltraTabPageControl
        Friend Owner As UltraTabControl

        Public Property Key() As String = ""

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value, "")
                If _tabPage IsNot Nothing Then _tabPage.Text = _text
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                If value = _visible Then Return
                _visible = value
                If Owner IsNot Nothing Then Owner.SyncPages()
            End Set
        End Property

        Public Property TabPage() As UltraTabPageControl
            Get
                Return _tabPage
            End Get
            Set(ByVal value As UltraTabPageControl)
                If _tabPage IsNot Nothing Then _tabPage.Tab = Nothing
                _tabPage = value
                If value IsNot Nothing Then
                    value.Tab = Me
                    If _text <> "" Then value.Text = _text Else _text = value.Text
                End If
                If Owner IsNot Nothing Then Owner.SyncPages()
            End Set
        End Property
    End Class

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Tab As UltraTab

        Public Sub New(ByVal tab As UltraTab)
            Me.Tab = tab
        End Sub
    End Class

    Public Delegate Sub ActiveTabChangedEventHandler(ByVal sender As Object, ByVal e As ActiveTabChangedEventArgs)

    Public Class UltraTabControl
        Inherits System.Windows.Forms.TabControl

        Private ReadOnly _tabs As Infragistics.Win.KeyedItems(Of UltraTab)
        Private _sharedControlsPage As UltraTabSharedControlsPage
        Private _syncing As Boolean
        Private _lastTab As UltraTab

        Public Event ActiveTabChanged As ActiveTabChangedEventHandler

        Public Sub New()
            MyBase.New()
            _tabs = New Infragistics.Win.KeyedItems(Of UltraTab)(Function(t) t.Key, AddressOf AttachTab)
        End Sub

        ''' <summary>The control's tabs by key.</summary>
        Public ReadOnly Property Tabs() As Infragistics.Win.KeyedItems(Of UltraTab)
            Get
                Return _tabs
            End Get
        End Property

        Public Property SharedControlsPage() As UltraTabSharedControlsPage
            Get
                Return _sharedControlsPage
            End Get
            Set(ByVal value As UltraTabSharedControlsPage)
                _sharedControlsPage = value
                PlaceSharedPage()
            End Set
        End Property

        ''' <summary>The tab whose page is shown (Nothing when no tab is visible).</summary>
        Public Shadows Property SelectedTab() As UltraTab
            Get
                Dim page As UltraTabPageControl = TryCast(MyBase.SelectedTab, UltraTabPageControl)
                If page Is Nothing Then Return Nothing
                Return page.Tab
            End Get
            Set(ByVal value As UltraTab)
                If value Is Nothing OrElse value.TabPage Is Nothing Then Return
                If Not value.Visible Then Return
                MyBase.SelectedTab = value.TabPage
                RaiseIfChanged()
            End Set
        End Property

        Private Sub AttachTab(ByVal tab As UltraTab)
            tab.Owner = Me
            SyncPages()
        End Sub

        ''' <summary>Shows the pages of the visible tabs, in the tabs' order, keeping the shown tab when it stays.</summary>
        Friend Sub SyncPages()
            Dim wasSelected As TabPage = MyBase.SelectedTab
            _syncing = True
            Try
                Dim wanted As New List(Of TabPage)
                For Each t As UltraTab In _tabs
                    If t.Visible AndAlso t.TabPage IsNot Nothing Then wanted.Add(t.TabPage)
                Next
                For i As Integer = TabPages.Count - 1 To 0 Step -1
                    If Not wanted.Contains(TabPages(i)) Then TabPages.RemoveAt(i)
                Next
                For i As Integer = 0 To wanted.Count - 1
                    If i >= TabPages.Count OrElse TabPages(i) IsNot wanted(i) Then
                        If TabPages.Contains(wanted(i)) Then TabPages.Remove(wanted(i))
                        TabPages.Insert(i, wanted(i))
                    End If
                Next
                If wasSelected IsNot Nothing AndAlso TabPages.Contains(wasSelected) Then
                    MyBase.SelectedTab = wasSelected
                ElseIf wasSelected IsNot Nothing AndAlso TabPages.Count > 0 Then
                    ' The shown tab was hidden: the next visible one is picked and its page shown
                    ' (Windows Forms keeps the index but does not show the page now under it).
                    Dim index As Integer = Math.Max(0, Math.Min(SelectedIndex, TabPages.Count - 1))
                    MyBase.SelectedIndex = -1
                    MyBase.SelectedIndex = index
                End If
            Finally
                _syncing = False
            End Try
            RaiseIfChanged()
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If Not _syncing Then RaiseIfChanged()
        End Sub

        ''' <summary>The shared controls show on every tab: their page lies under the shown page's own controls.</summary>
        Private Sub PlaceSharedPage()
            If _sharedControlsPage Is Nothing Then Return
            Dim page As TabPage = MyBase.SelectedTab
            If page Is Nothing Then Return
            If _sharedControlsPage.Parent IsNot page Then
                page.Controls.Add(_sharedControlsPage)
                _sharedControlsPage.Bounds = page.ClientRectangle
                _sharedControlsPage.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            End If
            _sharedControlsPage.SendToBack()
        End Sub

        Private Sub RaiseIfChanged()
            PlaceSharedPage()
            Dim current As UltraTab = SelectedTab
            If current Is _lastTab Then Return
            _lastTab = current
            If current IsNot Nothing Then RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs(current))
        End Sub

        Protected Overrides Function CreateControlsInstance() As System.Windows.Forms.Control.ControlCollection
            Return New UltraTabControlControls(Me)
        End Function

        ''' <summary>
        ''' Lets a designer add the shared-controls page and the tab pages to Controls: the shared page is
        ''' kept aside, a tab page is shown only through its tab.
        ''' </summary>
        Private Class UltraTabControlControls
            Inherits System.Windows.Forms.TabControl.ControlCollection

            Private ReadOnly _tabOwner As UltraTabControl

            Public Sub New(ByVal owner As UltraTabControl)
                MyBase.New(owner)
                _tabOwner = owner
            End Sub

            Public Overrides Sub Add(ByVal value As Control)
                If TypeOf value Is UltraTabSharedControlsPage Then
                    _tabOwner.SharedControlsPage = DirectCast(value, UltraTabSharedControlsPage)
                    Return
                End If
                Dim page As UltraTabPageControl = TryCast(value, UltraTabPageControl)
                If page IsNot Nothing AndAlso Not _tabOwner._syncing Then
                    If page.Tab Is Nothing OrElse Not page.Tab.Visible Then Return
                End If
                MyBase.Add(value)
            End Sub
        End Class
    End Class

End Namespace
