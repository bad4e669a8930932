' Stand-in for Infragistics.Win.UltraWinTabControl (Infragistics NetAdvantage, commercial, not available
' here): a keyed tab control on System.Windows.Forms.TabControl. Each UltraTab shows its TabPage
' (an UltraTabPageControl) while Visible; SelectedTab reads and picks the shown tab, and a change of the
' shown tab raises ActiveTabChanged.

Namespace Infragistics.Win.UltraWinTabControl

    Public Class UltraTabPageControl
        Inherits System.Windows.Forms.TabPage

        Private _tab As UltraTab

        ''' <summary>The tab this page belongs to.</summary>
        Public ReadOnly Property Tab() As UltraTab
            Get
                Return _tab
            End Get
        End Property

        Friend Sub SetTab(ByVal tab As UltraTab)
            _tab = tab
        End Sub
    End Class

    ''' <summary>Holds controls shown on every tab; kept by the tab control, not shown as a tab.</summary>
    Public Class UltraTabSharedControlsPage
        Inherits System.Windows.Forms.Panel
    End Class

    Public Class UltraTab
        Private _key As String = ""
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _tabPage As UltraTabPageControl
        Private _tag As Object
        Friend Owner As UltraTabControl

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = If(value, "")
            End Set
        End Property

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

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                If _tabPage IsNot Nothing Then _tabPage.Enabled = value
            End Set
        End Property

        Public Property Tag() As Object
            Get
                Return _tag
            End Get
            Set(ByVal value As Object)
                _tag = value
            End Set
        End Property

        Public Property TabPage() As UltraTabPageControl
            Get
                Return _tabPage
            End Get
            Set(ByVal value As UltraTabPageControl)
                If _tabPage IsNot Nothing Then _tabPage.SetTab(Nothing)
                _tabPage = value
                If value IsNot Nothing Then
                    value.SetTab(Me)
                    If _text <> "" Then value.Text = _text Else _text = value.Text
                    value.Enabled = _enabled
                End If
                If Owner IsNot Nothing Then Owner.SyncPages()
            End Set
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.Tabs.IndexOf(Me)
            End Get
        End Property

        ''' <summary>Picks this tab in its control.</summary>
        Public Sub [Select]()
            If Owner IsNot Nothing Then Owner.SelectedTab = Me
        End Sub
    End Class

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _tab As UltraTab

        Public Sub New(ByVal tab As UltraTab)
            _tab = tab
        End Sub

        Public ReadOnly Property Tab() As UltraTab
            Get
                Return _tab
            End Get
        End Property
    End Class

    Public Delegate Sub ActiveTabChangedEventHandler(ByVal sender As Object, ByVal e As ActiveTabChangedEventArgs)

    ''' <summary>The control's tabs by index or key (a missing key throws ArgumentException).</summary>
    Public Class UltraTabsCollection
        Implements IEnumerable

        Private ReadOnly _owner As UltraTabControl
        Private ReadOnly _list As New List(Of UltraTab)

        Friend Sub New(ByVal owner As UltraTabControl)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal key As String) As UltraTab
            Get
                For Each t As UltraTab In _list
                    If String.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase) Then Return t
                Next
                Throw New ArgumentException("No tab with key '" & key & "'.", "key")
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraTab
            Get
                Return _list(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Function Exists(ByVal key As String) As Boolean
            For Each t As UltraTab In _list
                If String.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function IndexOf(ByVal tab As UltraTab) As Integer
            Return _list.IndexOf(tab)
        End Function

        Public Function Add(ByVal tab As UltraTab) As UltraTab
            If tab.Key <> "" AndAlso Exists(tab.Key) Then
                Throw New ArgumentException("A tab with key '" & tab.Key & "' already exists.", "tab")
            End If
            _list.Add(tab)
            tab.Owner = _owner
            If tab.TabPage Is Nothing Then tab.TabPage = New UltraTabPageControl
            _owner.SyncPages()
            Return tab
        End Function

        Public Function Add(ByVal key As String) As UltraTab
            Return Add(key, key)
        End Function

        Public Function Add(ByVal key As String, ByVal text As String) As UltraTab
            Dim tab As New UltraTab(key)
            tab.Text = text
            Return Add(tab)
        End Function

        Public Sub AddRange(ByVal tabs As UltraTab())
            For Each t As UltraTab In tabs
                Add(t)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class UltraTabControl
        Inherits System.Windows.Forms.TabControl

        Private ReadOnly _tabs As UltraTabsCollection
        Private _sharedControlsPage As UltraTabSharedControlsPage
        Private _syncing As Boolean
        Private _lastTab As UltraTab

        Public Event ActiveTabChanged As ActiveTabChangedEventHandler

        Public Sub New()
            MyBase.New()
            _tabs = New UltraTabsCollection(Me)
        End Sub

        Public ReadOnly Property Tabs() As UltraTabsCollection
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

        Public Property ActiveTab() As UltraTab
            Get
                Return SelectedTab
            End Get
            Set(ByVal value As UltraTab)
                SelectedTab = value
            End Set
        End Property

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
            If current IsNot Nothing Then OnActiveTabChanged(New ActiveTabChangedEventArgs(current))
        End Sub

        Protected Overridable Sub OnActiveTabChanged(ByVal e As ActiveTabChangedEventArgs)
            RaiseEvent ActiveTabChanged(Me, e)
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
