''' <summary>
''' Builds and navigates an outline-style tree in which each node holds a key, text and tag, sits at
''' a depth below a level-0 root, and links to its siblings through previous and next pointers while
''' its children live in a Nodes collection keyed by generated strings. Each node caches two counts
''' that Nodes keeps current on every add, insert, remove and clear: ChildrenCount, the number of
''' all descendants, and VisibleNodesCount, the node itself plus the visible nodes below it. Those
''' counts let AbsIndex and FindNode convert between a node and its 1-based position in a
''' depth-first listing, and they drive the next and previous visible-node searches. Moving a node
''' rebuilds it as a fresh copy with a new key in its new place and then removes the original
''' together with its subtree.
''' </summary>
Public Class Node

    Private mstrKey As String
    Private mstrText As String
    Private mstrTag As String
    Private mblnExpanded As Boolean
    ''' <summary>
    ''' Counts all descendants, not just direct children, because UpdateChindrenCount adds each
    ''' change to every ancestor as well.
    ''' </summary>
    Private mintChildrenCount As Integer
    ''' <summary>
    ''' Holds 1 for this node plus the counts of its children while expanded, and stays at 1 while
    ''' collapsed because changes below a collapsed node stop there.
    ''' </summary>
    Private mintVisibleNodesCount As Integer
    ''' <summary>
    ''' Depth from the root, which is 0; it is set only by the constructor.
    ''' </summary>
    Private mintLevel As Integer
    ''' <summary>
    ''' Created lazily by the Nodes property, so it may be Nothing for a node that never had
    ''' children.
    ''' </summary>
    Private mobjNodes As Nodes
    Private mobjParent As Node
    ''' <summary>
    ''' Sibling links are maintained by the owning Nodes collection and give the display order.
    ''' </summary>
    Private mobjPrevNode As Node
    Private mobjNextNode As Node

    ''' <summary>
    ''' Gives the 1-based position of this node in a depth-first listing of the whole tree, with the
    ''' root at 1. Each earlier sibling adds its subtree size (ChildrenCount + 1), then the parent's
    ''' position is added. Example: under the root, A has two descendants, so its next sibling B
    ''' gets 1 + 3 + 1 = 5.
    ''' </summary>
    Friend ReadOnly Property AbsIndex() As Integer
        Get
            Dim objNode As Node
            Dim intIndex As Integer

            objNode = Me
            intIndex = 1

            Do
                If objNode.PrevNode Is Nothing Then
                    If Not mobjParent Is Nothing Then
                        intIndex = intIndex + mobjParent.AbsIndex
                    End If
                    Exit Do
                End If

                objNode = objNode.PrevNode
                intIndex = intIndex + objNode.ChildrenCount + 1
            Loop

            Return intIndex
        End Get
    End Property
    Friend Property PrevNode() As Node
        Get
            Return mobjPrevNode
        End Get
        Set(ByVal Value As Node)
            mobjPrevNode = Value
        End Set
    End Property
    Friend Property NextNode() As Node
        Get
            Return mobjNextNode
        End Get
        Set(ByVal Value As Node)
            mobjNextNode = Value
        End Set
    End Property
    Friend ReadOnly Property Root() As Node
        Get
            If mobjParent Is Nothing Then
                Return Me
            End If

            Return mobjParent.Root
        End Get
    End Property
    Friend ReadOnly Property VisibleNodesCount() As Integer
        Get
            Return mintVisibleNodesCount
        End Get
    End Property
    Public Property Parent() As Node
        Get
            Return mobjParent
        End Get
        Set(ByVal Value As Node)
            mobjParent = Value
        End Set
    End Property
    Public ReadOnly Property Level() As Integer
        Get
            Return mintLevel
        End Get
    End Property
    Public Property Key() As String
        Get
            Return mstrKey
        End Get
        Set(ByVal Value As String)
            mstrKey = Value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return mstrText
        End Get
        Set(ByVal Value As String)
            mstrText = Value
        End Set
    End Property
    Public Property Tag() As String
        Get
            Return mstrTag
        End Get
        Set(ByVal Value As String)
            mstrTag = Value
        End Set
    End Property
    Public ReadOnly Property HasChildren() As Boolean
        Get
            If mobjNodes Is Nothing OrElse mintChildrenCount = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Public ReadOnly Property Nodes() As Nodes
        Get
            If mobjNodes Is Nothing Then
                mobjNodes = New Nodes(Me)
            End If
            Return mobjNodes
        End Get
    End Property
    Public ReadOnly Property Expanded() As Boolean
        Get
            Return mblnExpanded
        End Get
    End Property
    Public ReadOnly Property Visible() As Boolean
        Get
            Dim objParent As Node
            Dim i As Integer

            If mintLevel = 0 Then
                '-- Root node is always visible
                Return True
            End If

            objParent = mobjParent
            ' Walks each ancestor up to the root, and any collapsed one hides this node. The root
            ' counts as expanded because Collapse ignores level 0.
            For i = mintLevel To 1 Step -1
                If Not objParent.Expanded Then
                    Return False
                End If
                objParent = objParent.Parent
            Next i

            Return True
        End Get
    End Property
    Public ReadOnly Property ChildrenCount() As Integer
        Get
            Return mintChildrenCount
        End Get
        '-- Property is updated by the Nodes object
    End Property

    ''' <summary>
    ''' Recreates SourceNode's descendants under TargetNode with the same text, tag and collapsed
    ''' state, while Add gives them fresh keys. Collapsing a target before its children are added
    ''' keeps its visible count at 1, since Add only raises the visible counts of expanded owners.
    ''' </summary>
    Private Sub CopyNode(ByVal SourceNode As Node, ByVal TargetNode As Node)
        Dim i As Integer
        Dim objNewNode As Node
        Dim objChild As Node
        Dim strText As String
        Dim strTag As String

        If SourceNode.ChildrenCount > 0 Then
            If Not SourceNode.Expanded Then
                TargetNode.Collapse()
            End If
            objChild = SourceNode.Nodes.FirstNode
            Do While Not objChild Is Nothing
                With objChild
                    strText = .Text
                    strTag = .Tag
                End With
                objNewNode = TargetNode.Nodes.Add(strText, strTag)
                If Not objChild.Expanded Then
                    objNewNode.Collapse()
                End If

                CopyNode(objChild, objNewNode)
                objChild = objChild.NextNode
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Adds diff to this node and every ancestor, which is why ChildrenCount covers all
    ''' descendants.
    ''' </summary>
    Friend Sub UpdateChindrenCount(ByVal diff As Integer)
        mintChildrenCount = mintChildrenCount + diff
        If Not mobjParent Is Nothing Then
            mobjParent.UpdateChindrenCount(diff)
        End If
    End Sub

    ''' <summary>
    ''' Adds diff here and climbs while each parent is expanded. A collapsed parent keeps its count
    ''' of 1, so hidden changes never reach nodes above it.
    ''' </summary>
    Friend Sub UpdateVisibleNodesCount(ByVal diff As Integer)
        mintVisibleNodesCount = mintVisibleNodesCount + diff
        If Not mobjParent Is Nothing Then
            If mobjParent.Expanded Then
                mobjParent.UpdateVisibleNodesCount(diff)
            End If
        End If
    End Sub

    Friend Function FindNextVisibleNode() As Node
        '-- Find next Visible Node
        Return FindNextVisibleNode(False)
    End Function

    ''' <summary>
    ''' Returns the node shown right after this one, or Nothing at the end. If this node is hidden,
    ''' the search restarts from its topmost collapsed ancestor. FindNext set to True skips
    ''' descending into children, which is how a last child climbs on to its parent's next sibling.
    ''' </summary>
    Friend Function FindNextVisibleNode(ByVal FindNext As Boolean) As Node
        '-- called FindNext is true if it's called from a node to find a
        '-- Visible node inside it's parent
        Dim objNode As Node
        Dim objParent As Node
        Dim i As Integer

        objNode = Nothing
        If mintLevel > 0 Then
            objParent = mobjParent
            ' Because the loop climbs toward the root, the last assignment is the collapsed
            ' ancestor nearest the root.
            For i = mintLevel To 1 Step -1
                If Not objParent.Expanded Then
                    objNode = objParent
                End If
                objParent = objParent.Parent
            Next i
        End If

        If Not objNode Is Nothing Then
            Return objNode.FindNextVisibleNode()
        ElseIf (Not FindNext And mblnExpanded And mintChildrenCount > 0) Then
            Return mobjNodes.FirstNode
        ElseIf mobjNextNode Is Nothing Then
            ' A level-1 node has the root as its parent, and the root has no siblings, so nothing
            ' follows.
            If mobjParent Is Nothing Or mintLevel = 1 Then
                Return Nothing
            Else
                Return mobjParent.FindNextVisibleNode(True)
            End If
        Else
            Return mobjNextNode
        End If
    End Function

    ''' <summary>
    ''' Returns the deepest last visible node in this subtree. A count of 1 means collapsed or
    ''' childless; a larger count implies expanded children, so the search follows the last child.
    ''' </summary>
    Friend Function FindLastVisibleChildNode() As Node
        If mintVisibleNodesCount = 1 Then
            Return Me
        End If
        Return mobjNodes.LastNode.FindLastVisibleChildNode()
    End Function

    ''' <summary>
    ''' Returns the node shown just before this one. That is the topmost collapsed ancestor if this
    ''' node is hidden, otherwise the last visible node under the previous sibling, otherwise the
    ''' parent; the root yields Nothing.
    ''' </summary>
    Friend Function FindPrevVisibleNode() As Node
        Dim objNode As Node
        Dim objParent As Node
        Dim i As Integer

        objNode = Nothing
        If mintLevel > 0 Then
            objParent = mobjParent
            For i = mintLevel To 1 Step -1
                If Not objParent.Expanded Then
                    objNode = objParent
                End If
                objParent = objParent.Parent
            Next i
        End If

        If Not objNode Is Nothing Then
            Return objNode
        ElseIf Not mobjPrevNode Is Nothing Then
            Return mobjPrevNode.FindLastVisibleChildNode()
        ElseIf mobjParent Is Nothing Then
            Return Nothing
        Else
            Return mobjParent
        End If
    End Function

    ''' <summary>
    ''' Starts as an expanded level-0 root with no children, counting only itself as visible.
    ''' </summary>
    Public Sub New()
        mstrKey = ""
        mstrText = ""
        mstrTag = ""
        mintLevel = 0
        mblnExpanded = True
        mintChildrenCount = 0
        mintVisibleNodesCount = 1
    End Sub

    Public Sub New(ByVal Key As String, ByVal Text As String, ByVal Tag As String, _
                   ByVal Level As Integer, ByVal Parent As Node)
        mstrKey = Key
        mstrText = Text
        mstrTag = Tag
        mintLevel = Level
        mobjParent = Parent
        mblnExpanded = True
        mintChildrenCount = 0
        mintVisibleNodesCount = 1
    End Sub

    ''' <summary>
    ''' The root cannot collapse, which keeps it always visible. Subtracting the count minus 1 drops
    ''' this node to 1 and removes its now-hidden descendants from the ancestors' counts.
    ''' </summary>
    Public Sub Collapse()
        If mintLevel = 0 Or Not mblnExpanded Then
            Exit Sub
        End If

        mblnExpanded = False
        UpdateVisibleNodesCount(-(mintVisibleNodesCount - 1))
    End Sub

    ''' <summary>
    ''' Adds back each child's cached visible count. The children kept their counts current while
    ''' collapsed, because updates only stopped at this node.
    ''' </summary>
    Public Sub Expand()
        Dim i As Integer

        If mblnExpanded Then
            Exit Sub
        End If

        mblnExpanded = True
        If Not mobjNodes Is Nothing Then
            For i = 1 To mobjNodes.Count
                UpdateVisibleNodesCount(mobjNodes.Item(i).VisibleNodesCount)
            Next i
        End If
    End Sub

    Public Sub ExpandAll()
        Dim i As Integer

        Expand()
        If Not mobjNodes Is Nothing Then
            For i = 1 To mobjNodes.Count
                mobjNodes.Item(i).ExpandAll()
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Moves the node to just after its parent in the grandparent's list, carrying its subtree
    ''' along. Nothing happens when the parent's level is 1 or less, so a node is never promoted to
    ''' level 1. The moved node is a new object with a new key.
    ''' </summary>
    Public Sub LevelUp()
        Dim objNode As Node

        If mobjParent.Level <= 1 Then
            Exit Sub
        End If

        objNode = mobjParent.Parent.Nodes.InsertAfter _
            (mobjParent.Key, mstrText, mstrTag)
        Call CopyNode(Me, objNode)
        ' The copy is built before Remove runs, because Remove clears this node's subtree, which
        ' CopyNode reads.
        mobjParent.Nodes.Remove(mstrKey)
    End Sub

    ''' <summary>
    ''' Makes the node the last child of its previous sibling; a first child has no previous sibling
    ''' and stays put.
    ''' </summary>
    Public Sub LevelDown()
        Dim objNode As Node

        If mobjPrevNode Is Nothing Then
            Exit Sub
        End If

        objNode = mobjPrevNode.Nodes.Add(mstrText, mstrTag)
        Call CopyNode(Me, objNode)
        mobjParent.Nodes.Remove(mstrKey)
    End Sub

    ''' <summary>
    ''' Swaps places with the previous sibling by inserting a copy before it and then removing this
    ''' instance.
    ''' </summary>
    Public Sub MoveUp()
        Dim objNode As Node

        If mobjPrevNode Is Nothing Then
            Exit Sub
        End If

        objNode = mobjParent.Nodes.InsertBefore _
            (mobjPrevNode.Key, mstrText, mstrTag)
        Call CopyNode(Me, objNode)
        mobjParent.Nodes.Remove(mstrKey)
    End Sub

    ''' <summary>
    ''' Swaps places with the next sibling by inserting a copy after it and then removing this
    ''' instance.
    ''' </summary>
    Public Sub MoveDown()
        Dim objNode As Node

        If mobjNextNode Is Nothing Then
            Exit Sub
        End If

        objNode = mobjParent.Nodes.InsertAfter _
            (mobjNextNode.Key, mstrText, mstrTag)
        Call CopyNode(Me, objNode)
        mobjParent.Nodes.Remove(mstrKey)
    End Sub

    ''' <summary>
    ''' Finds the node at a 1-based depth-first position counted from this node, continuing through
    ''' later siblings. Example: A has two descendants and a next sibling B; A.FindNode(4) gives an
    ''' inner index of 3, which exceeds 2, so B.FindNode(1) returns B. Called on the root, it
    ''' inverts AbsIndex, and past the end it returns Nothing.
    ''' </summary>
    Public Function FindNode(ByVal Index As Integer) As Node
        Dim intInnerIndex As Integer

        If Index = 1 Then
            Return Me
        End If

        intInnerIndex = Index - 1
        If ChildrenCount >= intInnerIndex Then
            Return Nodes.FirstNode.FindNode(intInnerIndex)
        Else
            intInnerIndex = intInnerIndex - ChildrenCount
            If NextNode Is Nothing Then
                Return Nothing
            Else
                Return NextNode.FindNode(intInnerIndex)
            End If
        End If
    End Function
End Class

''' <summary>
''' Holds the direct children of one owner node. The keyed Collection finds nodes by key or index,
''' while FirstNode, LastNode and the sibling links hold the display order. Inserted nodes are
''' appended to the Collection, so its index order can differ from the sibling order.
''' </summary>
Public Class Nodes

    Private mobjNodes As New Microsoft.VisualBasic.Collection
    Private mOwner As Node
    Private mobjFirstNode As Node
    Private mobjLastNode As Node
    ''' <summary>
    ''' Counter for keys of the form "N" plus a number. It is never reset, so a removed node's key
    ''' is not reused within this collection.
    ''' </summary>
    Private mintKey As Integer

    Public ReadOnly Property FirstNode() As Node
        Get
            Return mobjFirstNode
        End Get
    End Property
    Public ReadOnly Property LastNode() As Node
        Get
            Return mobjLastNode
        End Get
    End Property
    ''' <summary>
    ''' Takes a key string or a 1-based Collection index; an unknown key or an out-of-range index
    ''' yields Nothing instead of an error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As Object) As Node
        Get
            '-- If the key passed matches an exiting key the node is
            '-- returned; otherwise Nothing is returned
            On Error Resume Next
            Item = CType(mobjNodes.Item(Key), Node)
            If Err.Number Then
                Item = Nothing
            End If
        End Get
    End Property

    Public Sub New(ByVal Owner As Node)
        mOwner = Owner
    End Sub

    Public Overloads Sub Dispose()
        Dispose(True)
    End Sub

    Public Function Add() As Node
        Return Add("", "")
    End Function

    Public Function Add(ByVal Text As String) As Node
        Return Add(Text, "")
    End Function

    ''' <summary>
    ''' Appends at the end of the sibling chain. The descendant counts of the owner and all its
    ''' ancestors rise by 1, but visible counts rise only if the owner is expanded, which keeps a
    ''' collapsed owner at 1.
    ''' </summary>
    Public Function Add(ByVal Text As String, ByVal Tag As String) As Node
        Dim objNode As Node

        mintKey = mintKey + 1
        objNode = New Node("N" & CStr(mintKey), Text, Tag, mOwner.Level + 1, mOwner)

        '-- Update the pointers of its siblings
        If mobjNodes.Count = 0 Then
            mobjFirstNode = objNode
            mobjLastNode = objNode
        Else
            mobjLastNode.NextNode = objNode
            objNode.PrevNode = mobjLastNode
            mobjLastNode = objNode
        End If

        '-- Add to the collection and update the childrencount property
        mobjNodes.Add(objNode, objNode.Key)
        mOwner.UpdateChindrenCount(1)
        If mOwner.Expanded Then
            mOwner.UpdateVisibleNodesCount(1)
        End If
        Return objNode
    End Function

    ''' <summary>
    ''' Adds Count empty nodes; zero or less adds none.
    ''' </summary>
    Public Sub Add(ByVal Count As Integer)
        Dim i As Integer

        For i = 1 To Count
            Add()
        Next i
    End Sub

    ''' <summary>
    ''' The owner's counts drop by the number of direct children here, and each child's own Clear
    ''' then removes its descendants from the counts up the chain. Children are removed from the
    ''' highest index down because Remove(i) shifts later indices.
    ''' </summary>
    Public Sub Clear()
        Dim i As Integer
        Dim objNode As Node

        If mobjNodes Is Nothing Then
            Exit Sub
        ElseIf mobjNodes.Count = 0 Then
            Exit Sub
        Else
            mOwner.UpdateChindrenCount(-mobjNodes.Count)
            If mOwner.Expanded Then
                mOwner.UpdateVisibleNodesCount(-mobjNodes.Count)
            End If
        End If

        mobjLastNode = Nothing
        mobjFirstNode = Nothing

        For i = mobjNodes.Count To 1 Step -1
            objNode = CType(mobjNodes.Item(i), Node)
            ' HasChildren is checked instead of calling Nodes, which would create empty
            ' collections.
            If objNode.HasChildren Then
                objNode.Nodes.Clear()
            End If

            mobjNodes.Remove(i)
        Next i
    End Sub

    Public Function Count() As Integer
        Return mobjNodes.Count
    End Function

    ''' <summary>
    ''' Key must name a node in this collection. The new node takes that node's place in the sibling
    ''' chain and becomes FirstNode if the target was first.
    ''' </summary>
    Public Function InsertBefore(ByVal Key As String, ByVal Text As String, _
                                 ByVal Tag As String) As Node
        Dim objNode As Node
        Dim objTargetNode As Node
        Dim objPrevNode As Node

        mintKey = mintKey + 1
        objTargetNode = CType(mobjNodes.Item(Key), Node)
        objPrevNode = objTargetNode.PrevNode
        objNode = New Node("N" & CStr(mintKey), Text, Tag, mOwner.Level + 1, mOwner)

        '-- Update the pointers of its siblings
        objNode.NextNode = objTargetNode
        objNode.PrevNode = objPrevNode
        objTargetNode.PrevNode = objNode
        If Not objPrevNode Is Nothing Then
            objPrevNode.NextNode = objNode
        Else
            mobjFirstNode = objNode
        End If

        mobjNodes.Add(objNode, objNode.Key)
        mOwner.UpdateChindrenCount(1)
        If mOwner.Expanded Then
            mOwner.UpdateVisibleNodesCount(1)
        End If
        Return objNode
    End Function

    ''' <summary>
    ''' Key must name a node in this collection. The new node follows it in the sibling chain and
    ''' becomes LastNode if the target was last.
    ''' </summary>
    Public Function InsertAfter(ByVal Key As String, ByVal Text As String, _
                                ByVal Tag As String) As Node
        Dim objNode As Node
        Dim objTargetNode As Node
        Dim objNextNode As Node

        mintKey = mintKey + 1

        objTargetNode = CType(mobjNodes.Item(Key), Node)
        objNextNode = objTargetNode.NextNode
        objNode = New Node("N" & CStr(mintKey), Text, Tag, mOwner.Level + 1, mOwner)

        '-- Update the pointers of its siblings
        objNode.PrevNode = objTargetNode
        objNode.NextNode = objNextNode
        objTargetNode.NextNode = objNode
        If Not objNextNode Is Nothing Then
            objNextNode.PrevNode = objNode
        Else
            mobjLastNode = objNode
        End If

        mobjNodes.Add(objNode, objNode.Key)
        mOwner.UpdateChindrenCount(1)
        If mOwner.Expanded Then
            mOwner.UpdateVisibleNodesCount(1)
        End If
        Return objNode
    End Function

    ''' <summary>
    ''' Unlinks the node, clears its subtree so the counts above shed its descendants, then
    ''' subtracts the node itself.
    ''' </summary>
    Public Sub Remove(ByVal Key As Object)
        Dim objNode As Node

        objNode = CType(mobjNodes.Item(Key), Node)

        '-- Update the pointers of its siblings
        If mobjNodes.Count <= 1 Then
            mobjFirstNode = Nothing
            mobjLastNode = Nothing
        Else
            If objNode.PrevNode Is Nothing Then
                mobjFirstNode = objNode.NextNode
                mobjFirstNode.PrevNode = Nothing
            Else
                objNode.PrevNode.NextNode = objNode.NextNode
            End If

            If objNode.NextNode Is Nothing Then
                mobjLastNode = objNode.PrevNode
                mobjLastNode.NextNode = Nothing
            Else
                objNode.NextNode.PrevNode = objNode.PrevNode
            End If
        End If

        '-- Free children space if any
        If objNode.HasChildren Then
            objNode.Nodes.Clear()
        End If

        mobjNodes.Remove(Key)
        mOwner.UpdateChindrenCount(-1)
        If mOwner.Expanded Then
            mOwner.UpdateVisibleNodesCount(-1)
        End If
    End Sub


    Protected Overloads Overrides Sub Finalize()
        Dispose(False)
    End Sub

    ''' <summary>
    ''' Empties the collection and drops it; Clear's Nothing check lets a later call return early.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Call Clear()
        mobjNodes = Nothing
        If disposing Then
            GC.SuppressFinalize(Me)
        End If
    End Sub
End Class
