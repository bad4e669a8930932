' Stand-in for Infragistics.Win.UltraWinTree (Infragistics NetAdvantage, commercial, not available here):
' a keyed tree on System.Windows.Forms.TreeView. Nodes are found by key, carry a node style (check box,
' tri-state, option button, standard), a three-state CheckedState and left images; AfterCheck and
' AfterExpand hand over the node, MouseEnterElement/MouseLeaveElement tell when the pointer moves onto
' or off the vertical scrollbar.

Namespace Infragistics.Win.UltraWinTree

    Public Enum NodeStyle
        [Default] = 0
        Standard = 1
        CheckBox = 2
        CheckBoxTriState = 3
        OptionButton = 4
    End Enum

    ''' <summary>Settings that a node overrides.</summary>
    Public Class Override
        Private _nodeStyle As NodeStyle = NodeStyle.Default
        Friend Event Changed As EventHandler

        Public Property NodeStyle() As NodeStyle
            Get
                Return _nodeStyle
            End Get
            Set(ByVal value As NodeStyle)
                _nodeStyle = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class NodeEventArgs
        Inherits EventArgs

        Public ReadOnly TreeNode As UltraTreeNode

        Public Sub New(ByVal node As UltraTreeNode)
            TreeNode = node
        End Sub
    End Class

    Public Delegate Sub AfterNodeChangedEventHandler(ByVal sender As Object, ByVal e As NodeEventArgs)

    ''' <summary>The tree's vertical scrollbar.</summary>
    Public Class VerticalScrollbarUIElement
        Inherits Infragistics.Win.UIElement

        Public Sub New(ByVal parent As Infragistics.Win.UIElement, ByVal rect As Rectangle)
            MyBase.New(parent, Nothing, rect)
        End Sub
    End Class

    ''' <summary>The images drawn left of a node's text (the first one is shown).</summary>
    Public Class NodeImagesCollection
        Private ReadOnly _owner As UltraTreeNode
        ''' <summary>
        ''' Only the first image becomes the node's ImageIndex, whereas Infragistics draws every
        ''' left image.
        ''' </summary>
        Friend ReadOnly Images As New List(Of Image)

        Friend Sub New(ByVal owner As UltraTreeNode)
            _owner = owner
        End Sub

        Public Sub Add(ByVal image As Image)
            Images.Add(image)
            _owner.ApplyImage()
        End Sub
    End Class

    ''' <summary>
    ''' A tree's or a node's child nodes, by index or key. A missing key throws ArgumentException.
    ''' </summary>
    Public Class TreeNodesCollection
        Implements IEnumerable

        Private ReadOnly _nodes As TreeNodeCollection

        Friend Sub New(ByVal nodes As TreeNodeCollection)
            _nodes = nodes
        End Sub

        Private Function Find(ByVal key As String) As UltraTreeNode
            For Each n As TreeNode In _nodes
                Dim u As UltraTreeNode = TryCast(n, UltraTreeNode)
                If u IsNot Nothing AndAlso String.Equals(u.Key, key, StringComparison.OrdinalIgnoreCase) Then Return u
            Next
            Return Nothing
        End Function

        Default Public ReadOnly Property Item(ByVal key As String) As UltraTreeNode
            Get
                Dim node As UltraTreeNode = Find(key)
                If node Is Nothing Then Throw New ArgumentException("No node with key '" & key & "'.", "key")
                Return node
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraTreeNode
            Get
                Return DirectCast(_nodes(index), UltraTreeNode)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _nodes.Count
            End Get
        End Property

        ''' <summary>Position of the node with this key (-1 when none).</summary>
        Public Function IndexOf(ByVal key As String) As Integer
            Dim node As UltraTreeNode = Find(key)
            If node Is Nothing Then Return -1
            Return _nodes.IndexOf(node)
        End Function

        Public Function Add(ByVal key As String) As UltraTreeNode
            Return Add(key, key)
        End Function

        ''' <summary>A key already in the collection throws ArgumentException.</summary>
        Public Function Add(ByVal key As String, ByVal text As String) As UltraTreeNode
            If key <> "" AndAlso Find(key) IsNot Nothing Then
                Throw New ArgumentException("A node with key '" & key & "' already exists.", "key")
            End If
            Dim node As New UltraTreeNode(key, text)
            _nodes.Add(node)
            node.Attached()
            Return node
        End Function

        Public Sub Remove(ByVal node As UltraTreeNode)
            _nodes.Remove(node)
        End Sub

        Public Sub Clear()
            _nodes.Clear()
        End Sub

        ''' <summary>Enumerates a snapshot, so nodes may be removed while walking.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim snapshot As New List(Of UltraTreeNode)
            For Each n As TreeNode In _nodes
                Dim u As UltraTreeNode = TryCast(n, UltraTreeNode)
                If u IsNot Nothing Then snapshot.Add(u)
            Next
            Return snapshot.GetEnumerator()
        End Function
    End Class

    Public Class UltraTreeNode
        Inherits System.Windows.Forms.TreeNode

        Private WithEvents _override As New Override
        Private _checkedState As CheckState = CheckState.Unchecked
        Private _nodes As TreeNodesCollection
        Private _leftImages As NodeImagesCollection

        Friend Sub New(ByVal key As String, ByVal text As String)
            MyBase.New(If(text, ""))
            Name = If(key, "")
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return Name
            End Get
        End Property

        Public Shadows ReadOnly Property Nodes() As TreeNodesCollection
            Get
                If _nodes Is Nothing Then _nodes = New TreeNodesCollection(MyBase.Nodes)
                Return _nodes
            End Get
        End Property

        Public Shadows ReadOnly Property Parent() As UltraTreeNode
            Get
                Return TryCast(MyBase.Parent, UltraTreeNode)
            End Get
        End Property

        Friend ReadOnly Property Control() As UltraTree
            Get
                Return TryCast(TreeView, UltraTree)
            End Get
        End Property

        Public ReadOnly Property Override() As Override
            Get
                Return _override
            End Get
        End Property

        Public ReadOnly Property LeftImages() As NodeImagesCollection
            Get
                If _leftImages Is Nothing Then _leftImages = New NodeImagesCollection(Me)
                Return _leftImages
            End Get
        End Property

        ''' <summary>The node's own style, else Standard.</summary>
        Public ReadOnly Property NodeStyleResolved() As NodeStyle
            Get
                ' Only the node's own Override is consulted here; Infragistics falls back to the
                ' tree's Override (and the node collections' overrides) before the default.
                If _override.NodeStyle <> NodeStyle.Default Then Return _override.NodeStyle
                Return NodeStyle.Standard
            End Get
        End Property

        ''' <summary>Setting it (also from code) raises the tree's AfterCheck when the state changes.</summary>
        Public Property CheckedState() As CheckState
            Get
                Return _checkedState
            End Get
            Set(ByVal value As CheckState)
                If value = _checkedState Then Return
                _checkedState = value
                ShowState()
                Dim tree As UltraTree = Control
                ' No BeforeCheck is raised first, so a change cannot be cancelled here, as
                ' Infragistics' BeforeCheck allows.
                If tree IsNot Nothing Then tree.RaiseAfterCheck(Me)
            End Set
        End Property

        ''' <summary>Shows the style's box (none for Standard) in the node's check state.</summary>
        Friend Sub ShowState()
            Dim index As Integer
            Select Case NodeStyleResolved
                Case NodeStyle.CheckBox, NodeStyle.CheckBoxTriState
                    Select Case _checkedState
                        Case CheckState.Checked : index = UltraTree.StateChecked
                        Case CheckState.Indeterminate : index = UltraTree.StateIndeterminate
                        Case Else : index = UltraTree.StateUnchecked
                    End Select
                Case NodeStyle.OptionButton
                    index = If(_checkedState = CheckState.Checked, UltraTree.StateOptionOn, UltraTree.StateOptionOff)
                Case Else
                    index = -1
            End Select
            If StateImageIndex <> index Then StateImageIndex = index
        End Sub

        ''' <summary>Redraws the node.</summary>
        Public Sub Update()
            Dim tree As UltraTree = Control
            If tree IsNot Nothing AndAlso tree.IsHandleCreated Then tree.Invalidate()
        End Sub

        Private Sub Override_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _override.Changed
            ShowState()
        End Sub

        Friend Sub ApplyImage()
            Dim tree As UltraTree = Control
            If tree Is Nothing Then Return
            If _leftImages Is Nothing OrElse _leftImages.Images.Count = 0 Then
                If tree.ImageList IsNot Nothing Then
                    ImageIndex = 0
                    SelectedImageIndex = 0
                End If
                Return
            End If
            Dim index As Integer = tree.ImageIndexOf(_leftImages.Images(0))
            ImageIndex = index
            SelectedImageIndex = index
        End Sub

        ''' <summary>Called once the node is in a collection: binds its subtree to the tree.</summary>
        Friend Sub Attached()
            If Control Is Nothing Then Return
            ApplyImage()
            ShowState()
            For Each child As UltraTreeNode In Nodes
                child.Attached()
            Next
        End Sub
    End Class

    Public Class UltraTree
        Inherits System.Windows.Forms.TreeView

        ' State images: the boxes drawn left of the nodes, by style and check state.
        Friend Const StateUnchecked As Integer = 0
        Friend Const StateChecked As Integer = 1
        Friend Const StateIndeterminate As Integer = 2
        Friend Const StateOptionOff As Integer = 3
        Friend Const StateOptionOn As Integer = 4

        Private ReadOnly _nodes As TreeNodesCollection
        Private _images As ImageList
        Private ReadOnly _imageIndexes As New Dictionary(Of Image, Integer)
        Private _hoverElement As Infragistics.Win.UIElement

        Public Shadows Event AfterCheck As AfterNodeChangedEventHandler
        Public Shadows Event AfterExpand As AfterNodeChangedEventHandler
        Public Event MouseEnterElement As Infragistics.Win.UIElementEventHandler
        Public Event MouseLeaveElement As Infragistics.Win.UIElementEventHandler

        Public Sub New()
            MyBase.New()
            _nodes = New TreeNodesCollection(MyBase.Nodes)
            StateImageList = BuildStateImages()
        End Sub

        Public Shadows ReadOnly Property Nodes() As TreeNodesCollection
            Get
                Return _nodes
            End Get
        End Property

        ''' <summary>
        ''' Read-only and always the selected node here; in Infragistics ActiveNode can also be set,
        ''' and the active node is kept apart from the selected nodes.
        ''' </summary>
        Public ReadOnly Property ActiveNode() As UltraTreeNode
            Get
                Return TryCast(SelectedNode, UltraTreeNode)
            End Get
        End Property

        Private Shared Function BuildStateImages() As ImageList
            Dim list As New ImageList()
            list.ColorDepth = ColorDepth.Depth32Bit
            list.ImageSize = New Size(16, 16)
            For i As Integer = 0 To 4
                Dim bmp As New Bitmap(16, 16)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.Transparent)
                    Dim r As New Rectangle(1, 1, 13, 13)
                    Select Case i
                        Case StateUnchecked : ControlPaint.DrawCheckBox(g, r, ButtonState.Flat)
                        Case StateChecked : ControlPaint.DrawCheckBox(g, r, ButtonState.Flat Or ButtonState.Checked)
                        Case StateIndeterminate : ControlPaint.DrawMixedCheckBox(g, r, ButtonState.Flat Or ButtonState.Checked)
                        Case StateOptionOff : ControlPaint.DrawRadioButton(g, r, ButtonState.Flat)
                        Case StateOptionOn : ControlPaint.DrawRadioButton(g, r, ButtonState.Flat Or ButtonState.Checked)
                    End Select
                End Using
                list.Images.Add(bmp)
            Next
            Return list
        End Function

        Friend Function ImageIndexOf(ByVal img As Image) As Integer
            If _images Is Nothing Then
                _images = New ImageList()
                _images.ColorDepth = ColorDepth.Depth32Bit
                _images.ImageSize = New Size(16, 16)
                ' Index 0 stays blank for nodes without a left image.
                _images.Images.Add(New Bitmap(16, 16))
                ImageList = _images
            End If
            Dim index As Integer
            If Not _imageIndexes.TryGetValue(img, index) Then
                _images.Images.Add(img)
                index = _images.Images.Count - 1
                _imageIndexes(img) = index
            End If
            Return index
        End Function

        Friend Sub RaiseAfterCheck(ByVal node As UltraTreeNode)
            RaiseEvent AfterCheck(Me, New NodeEventArgs(node))
        End Sub

        ''' <summary>
        ''' What a click (or the space bar) on a node's box does: a check box toggles (an indeterminate
        ''' one becomes checked), a tri-state box goes unchecked, checked, indeterminate, and an option
        ''' button is checked and clears its option siblings.
        ''' </summary>
        Private Sub ToggleNode(ByVal node As UltraTreeNode)
            Select Case node.NodeStyleResolved
                Case NodeStyle.CheckBox
                    node.CheckedState = If(node.CheckedState = CheckState.Checked, CheckState.Unchecked, CheckState.Checked)
                Case NodeStyle.CheckBoxTriState
                    Select Case node.CheckedState
                        Case CheckState.Unchecked : node.CheckedState = CheckState.Checked
                        Case CheckState.Checked : node.CheckedState = CheckState.Indeterminate
                        Case Else : node.CheckedState = CheckState.Unchecked
                    End Select
                Case NodeStyle.OptionButton
                    If node.CheckedState = CheckState.Checked Then Return
                    Dim siblings As TreeNodesCollection = If(node.Parent Is Nothing, _nodes, node.Parent.Nodes)
                    For Each sibling As UltraTreeNode In siblings
                        If sibling IsNot node AndAlso sibling.NodeStyleResolved = NodeStyle.OptionButton Then
                            sibling.CheckedState = CheckState.Unchecked
                        End If
                    Next
                    node.CheckedState = CheckState.Checked
            End Select
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then
                Dim hit As TreeViewHitTestInfo = HitTest(e.Location)
                Dim node As UltraTreeNode = TryCast(hit.Node, UltraTreeNode)
                If node IsNot Nothing AndAlso hit.Location = TreeViewHitTestLocations.StateImage Then ToggleNode(node)
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim node As UltraTreeNode = ActiveNode
            If e.KeyCode = Keys.Space AndAlso node IsNot Nothing Then
                ToggleNode(node)
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnAfterExpand(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterExpand(e)
            Dim node As UltraTreeNode = TryCast(e.Node, UltraTreeNode)
            If node IsNot Nothing Then RaiseEvent AfterExpand(Me, New NodeEventArgs(node))
        End Sub

        ' ---- UI elements under the pointer: the tree and its vertical scrollbar ----

        Private Function ElementAt(ByVal p As Point) As Infragistics.Win.UIElement
            ' This element tree is rebuilt on each call and holds just the control and, when
            ' shown, its scrollbar; Infragistics reports elements for nodes, their text, images
            ' and expansion indicators too, so MouseEnterElement and MouseLeaveElement fire here
            ' only when the pointer moves between the tree body and the scrollbar.
            Dim root As New Infragistics.Win.UIElement(Nothing, Me, New Rectangle(0, 0, Width, Height))
            If HasVerticalScrollbar() Then
                Dim barWidth As Integer = SystemInformation.VerticalScrollBarWidth
                Dim bar As New VerticalScrollbarUIElement(root, New Rectangle(Math.Max(0, Width - barWidth - 2), 0, barWidth + 2, Height))
            End If
            Return root.ElementFromPoint(p)
        End Function

        ''' <summary>True when the nodes shown do not all fit, so the tree scrolls vertically.</summary>
        Private Function HasVerticalScrollbar() As Boolean
            If Not IsHandleCreated OrElse ItemHeight <= 0 Then Return False
            Dim shown As Integer = 0
            Dim n As TreeNode = If(MyBase.Nodes.Count > 0, MyBase.Nodes(0), Nothing)
            While n IsNot Nothing
                shown += 1
                If shown * ItemHeight > Height Then Return True
                n = n.NextVisibleNode
            End While
            Return False
        End Function

        ''' <summary>Raises MouseLeaveElement/MouseEnterElement when the pointer moves onto another kind of element.</summary>
        Private Sub TrackElement(ByVal element As Infragistics.Win.UIElement)
            Dim oldType As Type = If(_hoverElement Is Nothing, Nothing, _hoverElement.GetType())
            Dim newType As Type = If(element Is Nothing, Nothing, element.GetType())
            If oldType Is newType Then
                _hoverElement = element
                Return
            End If
            If _hoverElement IsNot Nothing Then RaiseEvent MouseLeaveElement(Me, New Infragistics.Win.UIElementEventArgs(_hoverElement))
            _hoverElement = element
            If element IsNot Nothing Then RaiseEvent MouseEnterElement(Me, New Infragistics.Win.UIElementEventArgs(element))
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            TrackElement(ElementAt(e.Location))
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            MyBase.OnMouseEnter(e)
            TrackElement(ElementAt(PointToClient(MousePosition)))
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            Dim p As Point = PointToClient(MousePosition)
            If ClientRectangle.Contains(p) Then
                ' Still over the control: the pointer went onto a child part (Mono's scrollbar).
                TrackElement(ElementAt(p))
            Else
                TrackElement(Nothing)
            End If
        End Sub
    End Class

End Namespace
