' Defines three colour presets for Infragistics buttons and applies one on request, and supports a
' checkbox tree of job-list entries. The tree helpers query child check states, prune unchecked
' nodes, write the keys of checked nodes to a text file and clear checks. The tree event handlers
' re-run SelectNode and CheckParentsForNode after a check changes and fill a node's children on
' first expand when a placeholder child is present. They also start a file drag from the active
' node once the mouse leaves a small box around the last press point. Each AfterCheck handling
' detaches the handler for its own duration so that check changes made meanwhile do not re-enter
' it.
Option Strict Off
Option Explicit On

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Drive Clones Objects"

    ''' <summary>
    ''' Selects which of the three prebuilt presets SetButtonState copies onto a button.
    ''' </summary>
    Public Enum ButtonStates
        Disabled
        Enabled
        Focused
    End Enum

    ''' <summary>
    ''' Builds all three presets once in its constructor, so SetButtonState can be called any time
    ''' after construction without further setup.
    ''' </summary>
    Public Class ButtonStateHelper

        Public Sub New()
            LoadDisabledState()
            LoadEnabledState()
            LoadFocusedState()
        End Sub

        ''' <summary>
        ''' A state value outside the three cases matches no branch and leaves the button untouched.
        ''' </summary>
        Public Sub SetButtonState(ByRef button As Infragistics.Win.Misc.UltraButton, ByVal state As ButtonStates)
            Select Case state
                Case ButtonStates.Disabled
                    ApplyStateToButton(_DisabledState, button)
                Case ButtonStates.Enabled
                    ApplyStateToButton(_EnabledState, button)
                Case ButtonStates.Focused
                    ApplyStateToButton(_FocusedState, button)
            End Select
        End Sub

        ''' <summary>
        ''' The border is transparent and the hover and pressed back colours stay blue, so a
        ''' disabled button shows no colour change when hovered or pressed.
        ''' </summary>
        Private Sub LoadDisabledState()
            _DisabledState = New ButtonState

            _DisabledState.Enabled = False
            _DisabledState.Appearance.AlphaLevel = CShort(0)
            _DisabledState.Appearance.BackColor = AppResources.Colors.Blue
            _DisabledState.Appearance.BorderColor = AppResources.Colors.Transparent
            _DisabledState.Appearance.BackColorDisabled = AppResources.Colors.Blue

            _DisabledState.HotTrackAppearance.BackColor = AppResources.Colors.Blue
            _DisabledState.HotTrackAppearance.BorderColor = AppResources.Colors.Black

            _DisabledState.PressedAppearance.BackColor = AppResources.Colors.Blue
            _DisabledState.PressedAppearance.BorderColor = AppResources.Colors.Black
        End Sub

        ''' <summary>
        ''' An enabled button turns bright green under the mouse and dark green while pressed, over
        ''' a blue base.
        ''' </summary>
        Private Sub LoadEnabledState()
            _EnabledState = New ButtonState

            _EnabledState.Enabled = True
            _EnabledState.Appearance.AlphaLevel = CShort(0)
            _EnabledState.Appearance.BackColor = AppResources.Colors.Blue
            _EnabledState.Appearance.BorderColor = AppResources.Colors.Black
            _EnabledState.Appearance.BackColorDisabled = AppResources.Colors.Blue

            _EnabledState.HotTrackAppearance.BackColor = AppResources.Colors.BrightGreen
            _EnabledState.HotTrackAppearance.BorderColor = AppResources.Colors.Black

            _EnabledState.PressedAppearance.BackColor = AppResources.Colors.DarkGreen
            _EnabledState.PressedAppearance.BorderColor = AppResources.Colors.Black
        End Sub

        ''' <summary>
        ''' Identical to the enabled preset except that the base back colour is dark green, the same
        ''' as the pressed colour, so a focused button looks held down.
        ''' </summary>
        Private Sub LoadFocusedState()
            _FocusedState = New ButtonState

            _FocusedState.Enabled = True
            _FocusedState.Appearance.AlphaLevel = CShort(0)
            _FocusedState.Appearance.BackColor = AppResources.Colors.DarkGreen
            _FocusedState.Appearance.BorderColor = AppResources.Colors.Black
            _FocusedState.Appearance.BackColorDisabled = AppResources.Colors.Blue

            _FocusedState.HotTrackAppearance.BackColor = AppResources.Colors.BrightGreen
            _FocusedState.HotTrackAppearance.BorderColor = AppResources.Colors.Black

            _FocusedState.PressedAppearance.BackColor = AppResources.Colors.DarkGreen
            _FocusedState.PressedAppearance.BorderColor = AppResources.Colors.Black
        End Sub

        ''' <summary>
        ''' Copies every field of the preset onto the button, property by property, so anything a
        ''' caller changed on these properties beforehand is overwritten.
        ''' </summary>
        Private Sub ApplyStateToButton(ByVal state As ButtonState, ByRef button As Infragistics.Win.Misc.UltraButton)
            button.Enabled = state.Enabled

            button.Appearance.AlphaLevel = state.Appearance.AlphaLevel
            button.Appearance.BackColor = state.Appearance.BackColor
            button.Appearance.BorderColor = state.Appearance.BorderColor
            button.Appearance.BackColorDisabled = state.Appearance.BackColorDisabled

            button.HotTrackAppearance.BackColor = state.HotTrackAppearance.BackColor
            button.HotTrackAppearance.BorderColor = state.HotTrackAppearance.BorderColor

            button.PressedAppearance.BackColor = state.PressedAppearance.BackColor
            button.PressedAppearance.BorderColor = state.PressedAppearance.BorderColor
        End Sub

        ''' <summary>
        ''' Each instance creates its own appearance objects, so the three presets share no
        ''' appearance objects with one another.
        ''' </summary>
        Private Class ButtonState
            Public Enabled As Boolean
            Public Appearance As New ButtonAppearance
            Public HotTrackAppearance As New ButtonHotTrackingAppearance
            Public PressedAppearance As New ButtonPressedAppearance

        End Class

        Private _DisabledState As ButtonState
        Private _EnabledState As ButtonState
        Private _FocusedState As ButtonState

    End Class

    Public Class ButtonAppearance
        Public AlphaLevel As Short
        Public BackColor As Color
        Public BackColorDisabled As Color
        Public BorderColor As Color
    End Class

    Private Class ButtonHotTrackingAppearance
        Public BackColor As Color
        Public BorderColor As Color
    End Class

    Private Class ButtonPressedAppearance
        Public BackColor As Color
        Public BorderColor As Color
    End Class

#Region "Treeview Drag Drop Stuff"

#End Region

    Private Enum NavButtons As Integer
        Back
        Cancel
        Forward
    End Enum

    ''' <summary>
    ''' Returns True when the node has no children at all, or when at least one direct child is
    ''' Checked or Indeterminate; otherwise it falls out of the loop returning the False set on the
    ''' next line.
    ''' </summary>
    Private Function HasCheckedChildNodes(ByVal node As Infragistics.Win.UltraWinTree.UltraTreeNode) As Boolean
        HasCheckedChildNodes = False

        If node.Nodes.Count = 0 Then
            Return True
        End If

        Dim childNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        For Each childNode In node.Nodes
            If childNode.CheckedState = CheckState.Checked OrElse _
                childNode.CheckedState = CheckState.Indeterminate Then

                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' A childless node counts as fully checked; an Indeterminate child counts as not checked, so
    ''' children Checked and Indeterminate give False.
    ''' </summary>
    Private Function HasAllChildNodesChecked(ByVal node As Infragistics.Win.UltraWinTree.UltraTreeNode) As Boolean
        If node.Nodes.Count = 0 Then
            Return True
        End If

        Dim childNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        For Each childNode In node.Nodes
            If childNode.CheckedState <> CheckState.Checked Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Nodes that are not Standard style, and Indeterminate nodes, are never removed themselves;
    ''' only their subtrees are pruned. A Standard node that is Checked keeps its whole subtree, and
    ''' one that is Unchecked is removed with everything under it.
    ''' </summary>
    Private Sub RemoveNodesNotSelected(ByRef node As Infragistics.Win.UltraWinTree.UltraTreeNode)
        Dim childNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        If node.NodeStyleResolved <> Infragistics.Win.UltraWinTree.NodeStyle.Standard OrElse _
            node.CheckedState = CheckState.Indeterminate Then

            ' A copy of the children is walked, as an unchecked child removes itself.
            For Each childNode In node.Nodes.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode).ToArray()
                RemoveNodesNotSelected(childNode)
            Next
        Else
            If node.CheckedState = CheckState.Checked Then Return

            If node.CheckedState = CheckState.Unchecked Then
                node.Remove()
            End If
        End If
    End Sub

    Private Function SaveJobListToFile(ByVal promptUser As Boolean) As String
    End Function

    ''' <summary>
    ''' File.CreateText overwrites any existing file at the path; the file ends up with one key per
    ''' line, walking top-level nodes in tree order.
    ''' </summary>
    Private Sub GenerateJobListFile(ByRef tree As Infragistics.Win.UltraWinTree.UltraTree, ByVal path As String)
        Dim fs As IO.StreamWriter = IO.File.CreateText(path)

        Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode
        For Each node In tree.Nodes
            Me.RecordJobListItemsFromNode(fs, node)
        Next

        fs.Flush()
        fs.Close()
    End Sub

    ''' <summary>
    ''' A Checked node writes only its own key and its children are not visited, while an
    ''' Indeterminate node writes nothing itself and recurses. Example: folder F Indeterminate with
    ''' child A Checked and child B Unchecked writes just A's key.
    ''' </summary>
    Private Sub RecordJobListItemsFromNode(ByRef listStream As IO.StreamWriter, ByRef node As Infragistics.Win.UltraWinTree.UltraTreeNode)
        If node.CheckedState = CheckState.Checked Then

            listStream.WriteLine(node.Key)

        ElseIf node.CheckedState = CheckState.Indeterminate Then

            Dim child As Infragistics.Win.UltraWinTree.UltraTreeNode
            For Each child In node.Nodes
                RecordJobListItemsFromNode(listStream, child)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Looks only at top-level nodes and, for option-button parents, at their direct children;
    ''' deeper levels are not visited. An empty tree returns True.
    ''' </summary>
    Private Function IsNoTreeViewItemSelected(ByRef tree As Infragistics.Win.UltraWinTree.UltraTree) As Boolean
        Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode

        For Each node In tree.Nodes

            ' Check to see if the node is directly selected.
            If node.NodeStyleResolved = Infragistics.Win.UltraWinTree.NodeStyle.Standard OrElse _
                node.NodeStyleResolved = Infragistics.Win.UltraWinTree.NodeStyle.CheckBoxTriState Then

                If node.CheckedState = CheckState.Checked OrElse _
                    node.CheckedState = CheckState.Indeterminate Then

                    Return False

                End If

            End If

            ' Check to see if the child node is selected.
            If node.NodeStyleResolved = Infragistics.Win.UltraWinTree.NodeStyle.OptionButton Then

                Dim childNode As Infragistics.Win.UltraWinTree.UltraTreeNode
                For Each childNode In node.Nodes

                    If childNode.NodeStyleResolved = Infragistics.Win.UltraWinTree.NodeStyle.Standard OrElse _
                        childNode.NodeStyleResolved = Infragistics.Win.UltraWinTree.NodeStyle.CheckBoxTriState Then

                        If childNode.CheckedState = CheckState.Checked OrElse _
                            childNode.CheckedState = CheckState.Indeterminate Then

                            Return False

                        End If

                    End If

                Next

            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' The skip match is by Key with String.Equals, which is case-sensitive. A skipped node keeps
    ''' its state but its children are still visited and unchecked unless they share that key.
    ''' </summary>
    Private Sub ClearTreeNode(ByRef node As Infragistics.Win.UltraWinTree.UltraTreeNode, Optional ByRef skipNode As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing)
        If Not skipNode Is Nothing _
            AndAlso skipNode.Key.Equals(node.Key) Then

            ' Do not uncheck this node.

        Else

            ' Uncheck this node.
            node.CheckedState = CheckState.Unchecked

        End If
        ' Recursion covers every descendant, so the whole subtree below the node is unchecked
        ' apart from skipped keys.
        Dim childNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        For Each childNode In node.Nodes
            Me.ClearTreeNode(childNode, skipNode)
        Next
    End Sub

#End Region

#Region "Treeview Drag Drop Stuff"

    ' The below code reproduces the tree drag behavior for the host stuff in drive configuration.

    Private Sub tvJobListFiles_AfterCheck(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles tvJobListFiles.AfterCheck
        ' Detaching first means any AfterCheck raised while the two calls below run does not
        ' re-enter this handler; the AddHandler at the end restores it.
        RemoveHandler Me.tvJobListFiles.AfterCheck, AddressOf Me.tvJobListFiles_AfterCheck

        ' Set the state for the selected node.
        Me.SelectNode(e.TreeNode, e.TreeNode.CheckedState)

        ' Check to see if the parents need to be updated.
        Me.CheckParentsForNode(e.TreeNode)

        AddHandler Me.tvJobListFiles.AfterCheck, AddressOf Me.tvJobListFiles_AfterCheck
    End Sub

    Private Sub tvJobListFiles_AfterExpand(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles tvJobListFiles.AfterExpand
        ' For this to work all the nodes have to be filled when the node is collapsed.

        Dim existNode As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing
        Try
            ' A child keyed with the parent's key plus this suffix marks a node whose real
            ' children have not been loaded yet; a lookup failure is caught and logged, leaving
            ' existNode as Nothing.
            existNode = e.TreeNode.Nodes(e.TreeNode.Key & "\FAKE_NODE")
        Catch ex As Exception
            Debug_WriteLine("--> " & ex.ToString)
        End Try

        If Not existNode Is Nothing Then

            ' Clearing removes the placeholder before the real children are added from the node's
            ' key, so later expands find no placeholder and do not reload.
            e.TreeNode.Nodes.Clear()
            Me.PopulateFileTreeNode(e.TreeNode.Key, e.TreeNode)

            e.TreeNode.Update()

        End If

        ' The children may have just been replaced, so SelectNode is run again for a checked node,
        ' with AfterCheck detached as in the check handler.
        If e.TreeNode.CheckedState = CheckState.Checked Then

            ' Update the children of the node.
            RemoveHandler Me.tvJobListFiles.AfterCheck, AddressOf Me.tvJobListFiles_AfterCheck
            Me.SelectNode(e.TreeNode, e.TreeNode.CheckedState)
            AddHandler Me.tvJobListFiles.AfterCheck, AddressOf Me.tvJobListFiles_AfterCheck

        End If

    End Sub

    Private Sub tvJobListFiles_MouseEnterElement(ByVal sender As Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles tvJobListFiles.MouseEnterElement

        ' While the pointer is over the vertical scrollbar, MouseMove is detached so dragging the
        ' scroll thumb cannot start a file drag.
        If TypeOf e.Element Is Infragistics.Win.UltraWinTree.VerticalScrollbarUIElement Then

            RemoveHandler Me.tvJobListFiles.MouseMove, AddressOf Me.tvJobListFiles_MouseMove

        End If

    End Sub

    Private Sub tvJobListFiles_MouseLeaveElement(ByVal sender As Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles tvJobListFiles.MouseLeaveElement

        If TypeOf e.Element Is Infragistics.Win.UltraWinTree.VerticalScrollbarUIElement Then

            ' Re-attaches MouseMove, balancing the removal made when the pointer entered the
            ' scrollbar.
            AddHandler Me.tvJobListFiles.MouseMove, AddressOf Me.tvJobListFiles_MouseMove

        End If

    End Sub

    Private Sub tvJobListFiles_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvJobListFiles.MouseMove
        Dim key As String
        Dim treeView As Infragistics.Win.UltraWinTree.UltraTree = CType(sender, Infragistics.Win.UltraWinTree.UltraTree)

        If Not treeView Is Nothing Then

            If treeView.Nodes.Count = 0 Then
                Exit Sub
            End If

            If treeView.ActiveNode Is Nothing Then
                Exit Sub
            End If

            key = treeView.ActiveNode.Key

            ' A node with an empty key is never offered for dragging.
            If key = "" Then Exit Sub

            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim ms As New Point(e.X, e.Y)
                ' The box has the system drag size and, after the next two lines, is centred on
                ' lastMouseDownPoint. Example: a 4 by 4 drag size and a press at (100,50) give a
                ' box from (98,48) covering x 98 to 101 and y 48 to 51, so moving to (103,50)
                ' starts a drag. With Option Strict Off, an odd width such as 5 halves to 2.5,
                ' which rounds to even and gives 2.
                Dim rect As Rectangle = New Rectangle(lastMouseDownPoint, System.Windows.Forms.SystemInformation.DragSize)
                rect.X = rect.X - System.Windows.Forms.SystemInformation.DragSize.Width / 2
                rect.Y = rect.Y - System.Windows.Forms.SystemInformation.DragSize.Height / 2

                If Not rect.Contains(ms) Then
                    ' The active node's key is offered as the only dropped file name, and only a
                    ' copy effect is allowed.
                    treeView.DoDragDrop(New DataObject(DataFormats.FileDrop, New String() {key}), DragDropEffects.Copy)
                End If
            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Members take the values 0 to 5 in declaration order, so reordering them changes any stored
    ''' or compared numbers.
    ''' </summary>
    Public Enum HostConnection As Integer
        Parallel
        SATA
        FireWire
        USB
        TCP_IP
        NAS
    End Enum

    ''' <summary>
    ''' Values run from 0 for No_Error upward in declaration order, so new members must go at the
    ''' end to keep existing numbers.
    ''' </summary>
    Public Enum DupliDiskErrors As Integer
        No_Error
        Time_Out_Error
        Ide_Error1
        Ide_Error2
        Irq_TimeOut
        Data_Req_Timeout
        Data_Read_Timeout
        Watch_Failed
        Drive_Has_Been_Found
        Bad_Status
        Ide_Error3
        Busy_TimeOut
        Power_Fail
        By_PassFail
        Buffer_Empty_Irq
        Buffer_Full_Irq
    End Enum

End Class
