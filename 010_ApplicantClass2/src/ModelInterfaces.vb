''' <summary>
''' The model behind the trees of SipControls2: nodes with values by id, the view that holds them
''' under one root and decides where dragged nodes may go, and filters over the nodes.
''' </summary>
Namespace Global.ModelInterfaces

    ''' <summary>
    ''' Gives the value that a column shows. The value id is the column's; Node.ValueType holds the
    ''' ids that no column shows.
    ''' </summary>
    Public Interface IGetValue
        Function GetValue(ByVal valueId As Integer) As Object
    End Interface

    ''' <summary>
    ''' Where dropped nodes go, seen from the target node: before or after it (into its parent), on
    ''' it, or under the root. NODE_COPY, a copy made without a target (a double click), goes under
    ''' the root like eUnder.
    ''' </summary>
    Public Enum InsertPos
        eBefore = 0
        eAfter = 1
        eOn = 2
        eUnder = 3
        NODE_COPY = eUnder
    End Enum

    ''' <summary>
    ''' One entry of a tree. Children that come from the server are loaded in LoadChilds, which the
    ''' tree calls before it opens the node.
    ''' </summary>
    Public MustInherit Class Node
        Implements IGetValue

        Public Enum ValueType
            ''' <summary>True when the entry is already assigned to a group.</summary>
            Related = -1
        End Enum

        Protected m_parent As Node
        Protected m_childs As New List(Of Node)
        Protected m_isExpanded As Boolean
        Protected m_isHighlighted As Boolean

        Public ReadOnly Property Parent() As Node
            Get
                Return m_parent
            End Get
        End Property

        Public ReadOnly Property ChildCount() As Integer
            Get
                Return m_childs.Count
            End Get
        End Property

        ''' <summary>
        ''' A copy, so the caller may add and remove children while it walks through them.
        ''' </summary>
        Public Function GetChilds() As Node()
            Return m_childs.ToArray()
        End Function

        Public Sub AddChild(ByVal nde As Node)
            nde.m_parent = Me
            m_childs.Add(nde)
        End Sub

        Public Sub RemoveChild(ByVal nde As Node)
            If m_childs.Remove(nde) Then nde.m_parent = Nothing
        End Sub

        Public Sub ClearChilds()
            For Each nde As Node In m_childs
                nde.m_parent = Nothing
            Next
            m_childs.Clear()
        End Sub

        ''' <summary>
        ''' 0 for the nodes directly under the root, -1 for the root itself.
        ''' </summary>
        Public ReadOnly Property Level() As Integer
            Get
                Dim lvl As Integer = -1
                Dim nde As Node = m_parent
                While nde IsNot Nothing
                    lvl += 1
                    nde = nde.m_parent
                End While
                Return lvl
            End Get
        End Property

        Public Property IsExpanded() As Boolean
            Get
                Return m_isExpanded
            End Get
            Set(ByVal value As Boolean)
                m_isExpanded = value
            End Set
        End Property

        ''' <summary>
        ''' A highlighted node is shown on a coloured background.
        ''' </summary>
        Public Property IsHighlighted() As Boolean
            Get
                Return m_isHighlighted
            End Get
            Set(ByVal value As Boolean)
                m_isHighlighted = value
            End Set
        End Property

        ''' <summary>
        ''' Whether the node can be opened; nodes whose children load on demand answer True until
        ''' they are loaded.
        ''' </summary>
        Public Overridable ReadOnly Property HasChilds() As Boolean
            Get
                Return m_childs.Count > 0
            End Get
        End Property

        Public Overridable Sub LoadChilds()
        End Sub

        Public Overridable Function GetValue(ByVal valueId As Integer) As Object Implements IGetValue.GetValue
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' The invisible top of a view; its children are the first level of the tree.
    ''' </summary>
    Public Class RootNode
        Inherits Node
    End Class

    ''' <summary>
    ''' Decides which nodes a tree shows: a node that matches is shown with everything under it.
    ''' </summary>
    Public MustInherit Class NodeFilter
        Public MustOverride Function Match(ByVal chld As Node) As Boolean
    End Class

    ''' <summary>
    ''' The nodes of a tree under one root. Views that accept dropped nodes override
    ''' CanInsertNodes and InsertNodesInto; this one accepts none.
    ''' </summary>
    Public Class NodeTreeView
        Protected m_rootNode As RootNode
        Protected m_showRoot As Boolean

        Public Sub New(ByVal showRoot As Boolean)
            m_rootNode = New RootNode
            m_showRoot = showRoot
        End Sub

        Public ReadOnly Property Root() As RootNode
            Get
                Return m_rootNode
            End Get
        End Property

        ''' <summary>
        ''' True when the tree shows the root as its own row.
        ''' </summary>
        Public ReadOnly Property ShowRoot() As Boolean
            Get
                Return m_showRoot
            End Get
        End Property

        Public Overridable Function CanInsertNodes(ByVal targetNode As Node, ByVal insertPos As InsertPos, ByVal draggedNodes() As Node, ByVal sourceView As NodeTreeView) As Boolean
            Return False
        End Function

        Public Overridable Sub InsertNodesInto(ByVal targetNode As Node, ByVal insertPos As InsertPos, ByVal nodes() As Node, ByVal sourceView As NodeTreeView)
        End Sub

        ''' <summary>
        ''' Without a parent the node goes under the root.
        ''' </summary>
        Public Overridable Sub AddNode(ByVal nde As Node, Optional ByVal parent As Node = Nothing)
            If parent Is Nothing Then parent = m_rootNode
            parent.AddChild(nde)
        End Sub

        Public Overridable Sub RemoveNodes(ByVal nodes() As Node)
            For Each nde As Node In nodes
                If nde.Parent IsNot Nothing Then nde.Parent.RemoveChild(nde)
            Next
        End Sub
    End Class

End Namespace
