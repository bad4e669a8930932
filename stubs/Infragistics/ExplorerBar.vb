' Stand-in for Infragistics.Win.UltraWinExplorerBar (Infragistics NetAdvantage, commercial, not available
' here): a navigation bar that shows each group as a clickable header with the selected group's
' container below it, on a Windows Forms Panel. Clicking an enabled header selects and activates the
' group (ActiveGroupChanged) and raises Click on the bar.

Namespace Infragistics.Win.UltraWinExplorerBar

    Public Class UltraExplorerBarGroup
        Private _key As String = ""
        Private _text As String = ""
        Private _enabled As Boolean = True
        Private _visible As Boolean = True
        Private _container As UltraExplorerBarContainerControl
        Private _tag As Object
        Friend Owner As UltraExplorerBar
        Friend ReadOnly Header As New Button

        Public Sub New()
            Header.FlatStyle = FlatStyle.Flat
            Header.TextAlign = ContentAlignment.MiddleLeft
            Header.Height = 28
            Header.Font = New Font(Header.Font, FontStyle.Bold)
            Header.TabStop = False
            AddHandler Header.Click, AddressOf Header_Click
        End Sub

        Public Sub New(ByVal key As String)
            Me.New()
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
                Header.Text = _text
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                Header.Enabled = value
                If _container IsNot Nothing Then _container.Enabled = value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                If Owner IsNot Nothing Then Owner.ArrangeGroups()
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

        ''' <summary>The panel shown under the header while this group is selected.</summary>
        Public Property Container() As UltraExplorerBarContainerControl
            Get
                Return _container
            End Get
            Set(ByVal value As UltraExplorerBarContainerControl)
                _container = value
                If value IsNot Nothing Then value.Enabled = _enabled
                If Owner IsNot Nothing Then Owner.AttachGroup(Me)
            End Set
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.Groups.IndexOf(Me)
            End Get
        End Property

        Private Sub Header_Click(ByVal sender As Object, ByVal e As EventArgs)
            If Owner IsNot Nothing Then Owner.HeaderClicked(Me)
        End Sub
    End Class

    Public Class UltraExplorerBarContainerControl
        Inherits System.Windows.Forms.Panel
    End Class

    Public Class GroupEventArgs
        Inherits EventArgs

        Private ReadOnly _group As UltraExplorerBarGroup

        Public Sub New(ByVal group As UltraExplorerBarGroup)
            _group = group
        End Sub

        Public ReadOnly Property Group() As UltraExplorerBarGroup
            Get
                Return _group
            End Get
        End Property
    End Class

    Public Delegate Sub GroupEventHandler(ByVal sender As Object, ByVal e As GroupEventArgs)

    ''' <summary>The bar's groups, by index or by key (a missing key throws ArgumentException).</summary>
    Public Class UltraExplorerBarGroupsCollection
        Implements IEnumerable

        Private ReadOnly _owner As UltraExplorerBar
        Private ReadOnly _list As New List(Of UltraExplorerBarGroup)

        Friend Sub New(ByVal owner As UltraExplorerBar)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal key As String) As UltraExplorerBarGroup
            Get
                For Each g As UltraExplorerBarGroup In _list
                    If String.Equals(g.Key, key, StringComparison.OrdinalIgnoreCase) Then Return g
                Next
                Throw New ArgumentException("No group with key '" & key & "'.", "key")
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraExplorerBarGroup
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
            For Each g As UltraExplorerBarGroup In _list
                If String.Equals(g.Key, key, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function IndexOf(ByVal group As UltraExplorerBarGroup) As Integer
            Return _list.IndexOf(group)
        End Function

        Public Function Add(ByVal group As UltraExplorerBarGroup) As UltraExplorerBarGroup
            If Exists(group.Key) AndAlso group.Key <> "" Then
                Throw New ArgumentException("A group with key '" & group.Key & "' already exists.", "group")
            End If
            _list.Add(group)
            group.Owner = _owner
            _owner.AttachGroup(group)
            Return group
        End Function

        Public Function Add(ByVal key As String) As UltraExplorerBarGroup
            Return Add(key, key)
        End Function

        Public Function Add(ByVal key As String, ByVal text As String) As UltraExplorerBarGroup
            Dim group As New UltraExplorerBarGroup(key)
            group.Text = text
            Return Add(group)
        End Function

        Public Sub AddRange(ByVal groups As UltraExplorerBarGroup())
            For Each g As UltraExplorerBarGroup In groups
                Add(g)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class UltraExplorerBar
        Inherits System.Windows.Forms.Panel

        Private ReadOnly _groups As UltraExplorerBarGroupsCollection
        Private _selectedGroup As UltraExplorerBarGroup
        Private _activeGroup As UltraExplorerBarGroup

        Public Event ActiveGroupChanged As GroupEventHandler
        Public Event SelectedGroupChanged As GroupEventHandler

        Public Sub New()
            MyBase.New()
            _groups = New UltraExplorerBarGroupsCollection(Me)
            BackColor = SystemColors.Window
        End Sub

        Public ReadOnly Property Groups() As UltraExplorerBarGroupsCollection
            Get
                Return _groups
            End Get
        End Property

        ''' <summary>The group whose container is shown.</summary>
        Public Property SelectedGroup() As UltraExplorerBarGroup
            Get
                Return _selectedGroup
            End Get
            Set(ByVal value As UltraExplorerBarGroup)
                If value Is _selectedGroup Then Return
                _selectedGroup = value
                ArrangeGroups()
                RaiseEvent SelectedGroupChanged(Me, New GroupEventArgs(value))
            End Set
        End Property

        ''' <summary>The group the user (or the program) last made active; a change raises ActiveGroupChanged.</summary>
        Public Property ActiveGroup() As UltraExplorerBarGroup
            Get
                Return _activeGroup
            End Get
            Set(ByVal value As UltraExplorerBarGroup)
                If value Is _activeGroup Then Return
                _activeGroup = value
                ArrangeGroups()
                If value IsNot Nothing Then OnActiveGroupChanged(New GroupEventArgs(value))
            End Set
        End Property

        Protected Overridable Sub OnActiveGroupChanged(ByVal e As GroupEventArgs)
            RaiseEvent ActiveGroupChanged(Me, e)
        End Sub

        Friend Sub AttachGroup(ByVal group As UltraExplorerBarGroup)
            If Not Controls.Contains(group.Header) Then Controls.Add(group.Header)
            If group.Container IsNot Nothing AndAlso Not Controls.Contains(group.Container) Then
                Controls.Add(group.Container)
            End If
            ArrangeGroups()
        End Sub

        Friend Sub HeaderClicked(ByVal group As UltraExplorerBarGroup)
            If Not Enabled OrElse Not group.Enabled Then Return
            SelectedGroup = group
            ActiveGroup = group
            OnClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            LayoutGroups()
        End Sub

        Friend Sub ArrangeGroups()
            LayoutGroups()
            Invalidate()
        End Sub

        ''' <summary>Headers stacked from the top; the selected group's container fills the space under its header.</summary>
        Private Sub LayoutGroups()
            If _groups Is Nothing Then Return
            Dim visibleGroups As New List(Of UltraExplorerBarGroup)
            For Each g As UltraExplorerBarGroup In _groups
                If g.Visible Then visibleGroups.Add(g)
            Next
            Dim headerHeight As Integer = 28
            Dim inner As Rectangle = DisplayRectangle
            Dim containerHeight As Integer = Math.Max(0, inner.Height - headerHeight * visibleGroups.Count)
            Dim y As Integer = inner.Top
            For Each g As UltraExplorerBarGroup In _groups
                Dim shown As Boolean = g.Visible
                g.Header.Visible = shown
                Dim isSelected As Boolean = shown AndAlso g Is _selectedGroup
                If shown Then
                    g.Header.SetBounds(inner.Left, y, inner.Width, headerHeight)
                    g.Header.BackColor = If(isSelected, SystemColors.Highlight, SystemColors.Control)
                    g.Header.ForeColor = If(isSelected, SystemColors.HighlightText, SystemColors.ControlText)
                    y += headerHeight
                End If
                If g.Container IsNot Nothing Then
                    If isSelected Then
                        g.Container.SetBounds(inner.Left, y, inner.Width, containerHeight)
                        g.Container.Visible = True
                        y += containerHeight
                    Else
                        g.Container.Visible = False
                    End If
                End If
            Next
        End Sub
    End Class

End Namespace
