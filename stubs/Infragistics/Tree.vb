' Stand-in for Infragistics.Win.UltraWinTree: UltraTree on the WinForms TreeView and UltraTreeNode on
' TreeNode. The node Key is the TreeNode name; the active node is kept apart from the selection,
' and selecting a node (Selected = True or a click) raises BeforeSelect, which can cancel it.
' NodeStyle.CheckBox, on the tree's or a node's Override, shows check boxes; the WinForms tree
' shows them on all its nodes or none, so once one node has the style, every node has a box.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinTree

    Public Enum ViewStyle
        [Default] = 0
        Standard = 1
        OutlookExpress = 2
        FreeForm = 3
    End Enum

    Public Enum SelectType
        [Default] = 0
        [Single] = 1
        Extended = 2
        None = 3
    End Enum

    Public Enum NodeStyle
        [Default] = 0
        Standard = 1
        CheckBox = 2
    End Enum

    Public Class Override
        Private m_NodeStyle As NodeStyle

        Friend Event Changed As EventHandler

        ''' <summary>
        ''' SelectionType is only stored here, and the WinForms tree always selects a single node,
        ''' whereas the Infragistics Override uses it to allow extended selection or no selection.
        ''' </summary>
        Public Property SelectionType As SelectType

        Public Property NodeStyle As NodeStyle
            Get
                Return m_NodeStyle
            End Get
            Set(ByVal value As NodeStyle)
                m_NodeStyle = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class UltraTreeNode
        Inherits TreeNode

        Private WithEvents m_Override As New Override

        Public Property Override As Override
            Get
                Return m_Override
            End Get
            Set(ByVal value As Override)
                m_Override = value
                OverrideChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Shows the tree's check boxes when this node, now in it, has the CheckBox style.</summary>
        Friend Sub OverrideChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Override.Changed
            Dim tree As UltraTree = TryCast(TreeView, UltraTree)
            If tree IsNot Nothing Then tree.ShowCheckBoxes()
        End Sub

        Public Property Key As String
            Get
                Return Name
            End Get
            Set(ByVal value As String)
                Name = value
            End Set
        End Property

        Public Property CheckedState As CheckState
            Get
                Return If(Checked, CheckState.Checked, CheckState.Unchecked)
            End Get
            Set(ByVal value As CheckState)
                ' A WinForms node has only a Boolean check, so Indeterminate is stored as
                ' unchecked here, while the Infragistics node keeps all three CheckState values.
                Checked = (value = CheckState.Checked)
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
            Set(ByVal value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property

        ''' <summary>Setting True selects the node in its tree (BeforeSelect first).</summary>
        Public Property Selected As Boolean
            Get
                Return TreeView IsNot Nothing AndAlso TreeView.SelectedNode Is Me
            End Get
            Set(ByVal value As Boolean)
                If TreeView Is Nothing Then Return
                If value Then
                    TreeView.SelectedNode = Me
                ElseIf TreeView.SelectedNode Is Me Then
                    TreeView.SelectedNode = Nothing
                End If
            End Set
        End Property

        Private m_Nodes As TreeNodesCollection

        ''' <summary>One collection object per owner, so callers can compare it with Is.</summary>
        Public Shadows ReadOnly Property Nodes As TreeNodesCollection
            Get
                If m_Nodes Is Nothing Then m_Nodes = New TreeNodesCollection(MyBase.Nodes)
                Return m_Nodes
            End Get
        End Property

        Public Shadows ReadOnly Property Parent As UltraTreeNode
            Get
                Return TryCast(MyBase.Parent, UltraTreeNode)
            End Get
        End Property

        ''' <summary>Images shown before the text (the tree's image list gets them).</summary>
        Public ReadOnly Property LeftImages As New NodeImagesCollection(Me)

        ''' <summary>
        ''' The keepVisible argument is ignored here; only WinForms EnsureVisible runs.
        ''' </summary>
        Public Sub BringIntoView(ByVal keepVisible As Boolean)
            EnsureVisible()
        End Sub

        Public ReadOnly Property HasNodes As Boolean
            Get
                Return MyBase.Nodes.Count > 0
            End Get
        End Property

        Public ReadOnly Property IsRootLevelNode As Boolean
            Get
                Return MyBase.Parent Is Nothing
            End Get
        End Property
    End Class

    Public Class NodeImagesCollection
        Inherits List(Of Image)

        Private ReadOnly m_Node As UltraTreeNode

        Friend Sub New(ByVal node As UltraTreeNode)
            m_Node = node
        End Sub

        ''' <summary>
        ''' A WinForms node shows one image, so each Add replaces the node's image with the newest
        ''' one, where UltraTreeNode shows all its left images side by side. Images added while the
        ''' node is outside a tree never reach the display, and removing an image from the list
        ''' leaves the shown image in place.
        ''' </summary>
        Public Shadows Sub Add(ByVal img As Image)
            MyBase.Add(img)
            Dim tv As TreeView = m_Node.TreeView
            If tv Is Nothing OrElse img Is Nothing Then Return
            If tv.ImageList Is Nothing Then tv.ImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
            Dim key As String = "i" & Runtime.CompilerServices.RuntimeHelpers.GetHashCode(img)
            If Not tv.ImageList.Images.ContainsKey(key) Then tv.ImageList.Images.Add(key, img)
            m_Node.ImageKey = key
            m_Node.SelectedImageKey = key
        End Sub
    End Class

    ''' <summary>The nodes of a tree or a node, as UltraTreeNodes.</summary>
    Public Class TreeNodesCollection
        Implements IEnumerable

        Private ReadOnly m_Nodes As TreeNodeCollection

        Friend Sub New(ByVal nodes As TreeNodeCollection)
            m_Nodes = nodes
        End Sub

        Public Function Add() As UltraTreeNode
            Return Add(New UltraTreeNode)
        End Function

        Public Function Add(ByVal node As UltraTreeNode) As UltraTreeNode
            m_Nodes.Add(node)
            node.OverrideChanged(node, EventArgs.Empty)
            Return node
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal node As UltraTreeNode)
            m_Nodes.Insert(index, node)
            node.OverrideChanged(node, EventArgs.Empty)
        End Sub

        Public Sub Remove(ByVal node As UltraTreeNode)
            m_Nodes.Remove(node)
        End Sub

        Public Sub Clear()
            m_Nodes.Clear()
        End Sub

        Public Function IndexOf(ByVal key As String) As Integer
            Return m_Nodes.IndexOfKey(key)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Nodes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraTreeNode
            Get
                Return CType(m_Nodes(index), UltraTreeNode)
            End Get
        End Property

        Public Function GetEnumerator() As NodeEnumerator
            Return New NodeEnumerator(m_Nodes)
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class NodeEnumerator
        Implements IEnumerator

        Private ReadOnly m_Nodes As TreeNodeCollection
        Private m_Index As Integer = -1

        Friend Sub New(ByVal nodes As TreeNodeCollection)
            m_Nodes = nodes
        End Sub

        Public ReadOnly Property Current As UltraTreeNode
            Get
                Return CType(m_Nodes(m_Index), UltraTreeNode)
            End Get
        End Property

        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            m_Index += 1
            Return m_Index < m_Nodes.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            m_Index = -1
        End Sub
    End Class

    Public Class SelectedNodesCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of UltraTreeNode)

        Friend Sub New(ByVal nodes As IList(Of UltraTreeNode))
            MyBase.New(nodes)
        End Sub
    End Class

    Public Class NodeEventArgs
        Inherits EventArgs

        Public ReadOnly Property TreeNode As UltraTreeNode

        Public Sub New(ByVal node As UltraTreeNode)
            TreeNode = node
        End Sub
    End Class

    Public Class CancelableNodeEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Property TreeNode As UltraTreeNode

        Public Sub New(ByVal node As UltraTreeNode)
            TreeNode = node
        End Sub
    End Class

    Public Class BeforeSelectEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Property NewSelections As SelectedNodesCollection

        Public Sub New(ByVal newSelections As SelectedNodesCollection)
            Me.NewSelections = newSelections
        End Sub
    End Class

    ''' <summary>Key mappings of the tree; once cleared, the arrow and paging keys no longer move in it.</summary>
    Public Class KeyActionMappingsCollection
        Friend IsCleared As Boolean

        ''' <summary>
        ''' Clear only raises a flag that ProcessCmdKey reads to swallow the eight arrow, Home/End
        ''' and paging keys. Other keys keep their WinForms behaviour, whereas clearing the
        ''' Infragistics mappings removes every key action.
        ''' </summary>
        Public Sub Clear()
            IsCleared = True
        End Sub
    End Class

    Public Class UltraTree
        Inherits TreeView
        Implements ISupportInitialize

        Private m_ActiveNode As UltraTreeNode

        Public Shadows Event BeforeSelect(ByVal sender As Object, ByVal e As BeforeSelectEventArgs)
        Public Shadows Event AfterCheck(ByVal sender As Object, ByVal e As NodeEventArgs)
        Public Shadows Event BeforeExpand(ByVal sender As Object, ByVal e As CancelableNodeEventArgs)

        ''' <summary>
        ''' ViewStyle is only stored here and never changes how the tree looks.
        ''' </summary>
        Public Property ViewStyle As ViewStyle
        Private WithEvents m_Override As New Override

        Public Property Override As Override
            Get
                Return m_Override
            End Get
            Set(ByVal value As Override)
                m_Override = value
                ShowCheckBoxes()
            End Set
        End Property

        Private Sub OverrideChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Override.Changed
            ShowCheckBoxes()
        End Sub

        ''' <summary>Turns the check boxes on once the tree or one of its nodes has the CheckBox style.</summary>
        Friend Sub ShowCheckBoxes()
            If Not CheckBoxes AndAlso (m_Override.NodeStyle = NodeStyle.CheckBox OrElse HasCheckBoxNode(Nodes)) Then CheckBoxes = True
        End Sub

        Private Shared Function HasCheckBoxNode(ByVal nodes As TreeNodesCollection) As Boolean
            For Each node As UltraTreeNode In nodes
                If node.Override.NodeStyle = NodeStyle.CheckBox OrElse HasCheckBoxNode(node.Nodes) Then Return True
            Next
            Return False
        End Function
        Public ReadOnly Property KeyActionMappings As New KeyActionMappingsCollection

        Private m_Nodes As TreeNodesCollection

        ''' <summary>One collection object per owner, so callers can compare it with Is.</summary>
        Public Shadows ReadOnly Property Nodes As TreeNodesCollection
            Get
                If m_Nodes Is Nothing Then m_Nodes = New TreeNodesCollection(MyBase.Nodes)
                Return m_Nodes
            End Get
        End Property

        Public Function GetNodeByKey(ByVal key As String) As UltraTreeNode
            Dim found() As TreeNode = MyBase.Nodes.Find(key, True)
            Return If(found.Length = 0, Nothing, TryCast(found(0), UltraTreeNode))
        End Function

        ''' <summary>The node with the focus; setting it does not select it.</summary>
        Public Property ActiveNode As UltraTreeNode
            Get
                Return If(m_ActiveNode, TryCast(SelectedNode, UltraTreeNode))
            End Get
            Set(ByVal value As UltraTreeNode)
                m_ActiveNode = value
            End Set
        End Property

        ''' <summary>
        ''' The collection holds at most the one WinForms SelectedNode, even where the Infragistics
        ''' tree would report several selected nodes.
        ''' </summary>
        Public ReadOnly Property SelectedNodes As SelectedNodesCollection
            Get
                Dim n As UltraTreeNode = TryCast(SelectedNode, UltraTreeNode)
                Return New SelectedNodesCollection(If(n Is Nothing, New UltraTreeNode() {}, {n}))
            End Get
        End Property

        Public Shadows Property TopNode As UltraTreeNode
            Get
                Return TryCast(MyBase.TopNode, UltraTreeNode)
            End Get
            Set(ByVal value As UltraTreeNode)
                MyBase.TopNode = value
            End Set
        End Property

        Public Function GetNodeFromPoint(ByVal pt As Point) As UltraTreeNode
            Return TryCast(GetNodeAt(pt), UltraTreeNode)
        End Function

        Protected Overrides Sub OnBeforeSelect(ByVal e As TreeViewCancelEventArgs)
            Dim n As UltraTreeNode = TryCast(e.Node, UltraTreeNode)
            Dim args As New BeforeSelectEventArgs(New SelectedNodesCollection(If(n Is Nothing, New UltraTreeNode() {}, {n})))
            RaiseEvent BeforeSelect(Me, args)
            e.Cancel = e.Cancel OrElse args.Cancel
            MyBase.OnBeforeSelect(e)
        End Sub

        Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
            m_ActiveNode = TryCast(e.Node, UltraTreeNode)
            MyBase.OnAfterSelect(e)
        End Sub

        Protected Overrides Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
            RaiseEvent AfterCheck(Me, New NodeEventArgs(TryCast(e.Node, UltraTreeNode)))
            MyBase.OnAfterCheck(e)
        End Sub

        Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
            Dim args As New CancelableNodeEventArgs(TryCast(e.Node, UltraTreeNode))
            RaiseEvent BeforeExpand(Me, args)
            e.Cancel = e.Cancel OrElse args.Cancel
            MyBase.OnBeforeExpand(e)
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If KeyActionMappings.IsCleared Then
                Select Case keyData
                    Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown
                        Return True
                End Select
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
