' Stand-in for Infragistics.Win.UltraWinExplorerBar (Infragistics NetAdvantage, commercial, not available
' here): a navigation bar that shows each group as a clickable header with the selected group's
' container below it, on a Windows Forms Panel. Clicking an enabled header selects and activates the
' group (ActiveGroupChanged) and raises Click on the bar.

Namespace Infragistics.Win.UltraWinExplorerBar

    Public Class UltraExplorerBarGroup
        Private _enabled As Boolean = True
        Private _visible As Boolean = True
        Private _container As UltraExplorerBarContainerControl
        Friend Owner As UltraExplorerBar
        Friend ReadOnly Header As New Button

        Public Sub New()
            Header.FlatStyle = FlatStyle.Flat
            Header.TextAlign = ContentAlignment.MiddleLeft
            Header.Height = 28
            Header.Font = New Font(Header.Font, FontStyle.Bold)
            Header.TabStop = False
            AddHandler Header.Click, Sub(sender, e) Owner.HeaderClicked(Me)
        End Sub

        Public Property Key() As String = ""

        Public Property Text() As String
            Get
                Return Header.Text
            End Get
            Set(ByVal value As String)
                Header.Text = value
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
    End Class

    Public Class UltraExplorerBarContainerControl
        Inherits System.Windows.Forms.Panel
    End Class

    Public Class GroupEventArgs
        Inherits EventArgs

        Public ReadOnly Group As UltraExplorerBarGroup

        Public Sub New(ByVal group As UltraExplorerBarGroup)
            Me.Group = group
        End Sub
    End Class

    Public Delegate Sub GroupEventHandler(ByVal sender As Object, ByVal e As GroupEventArgs)

    Public Class UltraExplorerBar
        Inherits System.Windows.Forms.Panel

        Private ReadOnly _groups As Infragistics.Win.KeyedItems(Of UltraExplorerBarGroup)
        Private _selectedGroup As UltraExplorerBarGroup
        Private _activeGroup As UltraExplorerBarGroup

        Public Event ActiveGroupChanged As GroupEventHandler

        Public Sub New()
            MyBase.New()
            _groups = New Infragistics.Win.KeyedItems(Of UltraExplorerBarGroup)(Function(g) g.Key, AddressOf AttachGroup)
            BackColor = SystemColors.Window
        End Sub

        ''' <summary>The bar's groups by key.</summary>
        Public ReadOnly Property Groups() As Infragistics.Win.KeyedItems(Of UltraExplorerBarGroup)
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
                ' Changing the selection raises no event in this stub, whereas the real
                ' UltraExplorerBar raises SelectedGroupChanging and SelectedGroupChanged.
                If value Is _selectedGroup Then Return
                _selectedGroup = value
                ArrangeGroups()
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
                If value IsNot Nothing Then RaiseEvent ActiveGroupChanged(Me, New GroupEventArgs(value))
            End Set
        End Property

        Friend Sub AttachGroup(ByVal group As UltraExplorerBarGroup)
            group.Owner = Me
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
