' Tree view that shows UserAssGroup objects as top-level nodes under the root, with m_userass as
' the store it loads from, searches and writes to. The shared map m_agidToNode links group IDs to
' their nodes. LoadAssGroups creates that map, and AddNode and LoadSearch extend it, so
' LoadAssGroups must run before those methods or before HighlightRel and GetGroupName. For drag
' and drop, CanInsertNodes accepts AssNode or SipStdNode payloads. InsertNodesInto resolves or
' creates the target group, writes membership through m_userass and updates each node's relations.
' When the drag starts in this view, it also detaches moved nodes from their old groups and
' deletes merged groups.
Imports ModelInterfaces
Imports SipServerComm
Imports SipServerComm.UserAss

Public Class UserAssGroupView
    Inherits NodeTreeView
    ''' <summary>
    ''' Dictionary.Add throws on a repeated ID, so each group may be registered only once.
    ''' </summary>
    Protected m_agidToNode As Dictionary(Of Long, UserAssGrpNode)
    ''' <summary>
    ''' Remembers the highlighted IDs so the next HighlightRel call can clear them; the caller's
    ''' list is stored, not copied.
    ''' </summary>
    Protected m_relList As List(Of Integer)
    Protected m_userass As UserAss

    Public Sub New(userass As UserAss)
        MyBase.New(False)
        m_userass = userass

    End Sub

    ''' <summary>
    ''' Replaces the map with a new one but does not remove children already under Root.
    ''' </summary>
    Public Sub LoadAssGroups()
        m_agidToNode = New Dictionary(Of Long, UserAssGrpNode)
        For Each d As UserAssGroup In m_userass.GetGroups
            Dim nd = New UserAssGrpNode(d)
            Root.AddChild(nd)
            m_agidToNode.Add(d.ID, nd)
        Next

    End Sub

    ''' <summary>
    ''' Every ID must be in m_agidToNode, or Item throws KeyNotFoundException; passing Nothing fails
    ''' at the second For Each after the old highlights are cleared.
    ''' </summary>
    Public Sub HighlightRel(ByVal relLst As List(Of Integer))
        If (m_relList IsNot Nothing) Then
            For Each ag In m_relList
                m_agidToNode.Item(ag).IsHighlighted = False
            Next
        End If
        m_relList = relLst
        For Each ag In m_relList
            m_agidToNode.Item(ag).IsHighlighted = True
        Next
    End Sub

    ''' <summary>
    ''' Group nodes alone are rejected; for example, dragging only a UserAssGrpNode onto another
    ''' group returns False.
    ''' </summary>
    Public Overrides Function CanInsertNodes(targetNode As Node, insertPos As InsertPos, nodes() As Node, sourceView As NodeTreeView) As Boolean
        ' For a before or after drop, the check runs on the target's parent, so dropping beside a
        ' group means dropping under the root.
        If Not (insertPos = InsertPos.eOn) Then
            targetNode = targetNode.Parent
        End If
        Dim atNodes = GetAtNodesFromArray(nodes)
        Dim assNodes = GetAssNodesFromArray(nodes)
        If TypeOf (targetNode) Is ModelInterfaces.RootNode AndAlso (atNodes.Count > 0 Or assNodes.Count > 0) Then
            Return True
        End If
        ' An empty tree accepts the drop whatever the target type.
        If (TypeOf (targetNode) Is UserAssGrpNode Or m_rootNode.ChildCount = 0) AndAlso (atNodes.Count > 0 Or assNodes.Count > 0) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Overrides Sub InsertNodesInto(targetNode As Node, insertPos As InsertPos, nodes() As Node, sourceView As NodeTreeView)
        If targetNode Is m_rootNode Then
            insertPos = InsertPos.eUnder
        End If
        ' Root targets and under drops both resolve to the root, so they lead to a new group
        ' below.
        If insertPos = InsertPos.eUnder Then
            targetNode = m_rootNode
        End If
        If (insertPos = InsertPos.eBefore Or insertPos = InsertPos.eAfter) Then
            targetNode = targetNode.Parent
        End If
        Dim assNodes = GetAssNodesFromArray(nodes)
        Dim atNodes = GetAtNodesFromArray(nodes)
        Dim grpNodes = GetGroupNodesFromArray(nodes)
        ' A drop on the root creates a group named by GetBestName; AddNode registers it in the map
        ' before it becomes the target.
        If TypeOf (targetNode) Is ModelInterfaces.RootNode And (assNodes.Count > 0 Or atNodes.Count > 0 Or grpNodes.Count > 0) Then
            Dim name = GetBestName(assNodes, atNodes)
            Dim agid = m_userass.CreateNew(name, 0)
            Dim newGrp = New UserAssGroup(agid, False, name, m_userass)
            Dim parentNode = New UserAssGrpNode(newGrp)
            Me.AddNode(parentNode, Me.Root)
            targetNode = parentNode
        End If
        If TypeOf (targetNode) Is UserAssGrpNode Then
            Dim parentNode = DirectCast(targetNode, UserAssGrpNode)
            Dim agid = parentNode.Group.ID

            If (assNodes.Count > 0 Or grpNodes.Count > 0) Then
                Dim newAuids = GetAuids(assNodes)
                ' Dragged groups are merged: their members' AuIds join the target.
                For Each grpNode In grpNodes
                    If (grpNode.Group.ID = agid) Then
                        ' Raised before AddToGrp, though earlier group nodes in this loop were
                        ' already marked unloaded.
                        Throw New InvalidOperationException("Dragged nodes on self!")
                    End If
                    grpNode.IsLoaded = False
                    Dim ass = grpNode.Group.GetAss
                    For Each a In ass
                        newAuids.Add(a.AuId)
                    Next
                Next
                ' One call covers all collected IDs, but AddRel runs only for dragged AssNodes,
                ' not for members of merged groups.
                m_userass.AddToGrp(agid, newAuids)
                For Each nd In assNodes
                    nd.Ass.AddRel(agid)
                Next
                If parentNode.IsLoaded Then
                    For Each nd In assNodes
                        parentNode.AddChild(New AssNode(nd.Ass))
                    Next
                End If

                ' The move cleanup runs only for drags within this view; each AssNode's Parent
                ' must be a UserAssGrpNode, or DirectCast throws.
                If sourceView Is Me Then
                    ' Removals are batched per source group; for example, nodes a and b from group
                    ' 5 and c from group 7 dropped on 9 give RemoveAuidsFromGrp(5, [a, b]) and (7,
                    ' [c]).
                    Dim delList = New Dictionary(Of Integer, List(Of Long))
                    For Each ass In assNodes
                        Dim oldId = DirectCast(ass.Parent, UserAssGrpNode).Group.ID
                        Dim assid = ass.Ass.AuId
                        If oldId = agid Then Continue For
                        If Not delList.ContainsKey(oldId) Then
                            delList.Add(oldId, New List(Of Long))
                        End If
                        ass.Ass.RemoveRel(oldId)
                        delList.Item(oldId).Add(assid)
                    Next
                    For Each d As KeyValuePair(Of Integer, List(Of Long)) In delList
                        m_userass.RemoveAuidsFromGrp(d.Key, d.Value)
                    Next

                    ' Every dragged AssNode is removed, including ones already in the target; a
                    ' loaded target received fresh AssNode copies above.
                    Me.RemoveNodes(assNodes.ToArray)
                    For i As Integer = grpNodes.Count - 1 To 0 Step -1
                        m_userass.DeleteAssGroup(grpNodes(i).Group.ID)
                    Next

                    Me.RemoveNodes(grpNodes.ToArray)
                End If
            End If

            ' Term nodes are added in one call, and a loaded target is reloaded as a whole instead
            ' of having children appended.
            If atNodes.Count > 0 Then
                m_userass.AddAtToGrp(agid, GetAtids(atNodes))
                For Each nd In atNodes
                    nd.Term.AddRel(agid)
                Next
                If parentNode.IsLoaded Then
                    parentNode.Reload()
                End If

            End If

        End If
    End Sub

    Private Function GetAtNodesFromArray(nodes() As ModelInterfaces.Node) As List(Of SipStdNode)
        Dim rv As New List(Of SipStdNode)
        For Each nd In nodes
            If TypeOf (nd) Is SipStdNode Then
                rv.Add(DirectCast(nd, SipStdNode))
            End If
        Next
        Return rv

    End Function

    Private Function GetAssNodesFromArray(nodes() As ModelInterfaces.Node) As List(Of AssNode)
        Dim rv As New List(Of AssNode)
        For Each nd In nodes
            If TypeOf (nd) Is AssNode Then
                rv.Add(DirectCast(nd, AssNode))
            End If
        Next
        Return rv

    End Function

    Private Function GetAuids(ByVal assNodeList As List(Of AssNode)) As List(Of Long)
        Dim rv As New List(Of Long)
        For Each a In assNodeList
            rv.Add(a.Ass.AuId)
        Next
        Return rv
    End Function

    Private Function GetAtids(ByVal atNodeList As List(Of SipStdNode)) As List(Of Long)
        Dim rv As New List(Of Long)
        For Each a In atNodeList
            rv.Add(a.Term.AtId)
        Next
        Return rv
    End Function

    ''' <summary>
    ''' Keeps the map in step with groups added through AddNode; the map must exist, and a duplicate
    ''' ID throws.
    ''' </summary>
    Public Overrides Sub AddNode(ByVal nde As ModelInterfaces.Node, Optional ByVal parent As ModelInterfaces.Node = Nothing)
        MyBase.AddNode(nde, parent)
        If TypeOf (nde) Is UserAssGrpNode Then
            Dim grp = DirectCast(nde, UserAssGrpNode)
            m_agidToNode.Add(grp.Group.ID, grp)
        End If
    End Sub

    ''' <summary>
    ''' Priority is the first SipStdNode's term name, then the first AssNode's name, then "New
    ''' Group"; for example, [AssNode "X", SipStdNode "Y"] gives "Y".
    ''' </summary>
    Private Function GetBestName(ByVal assNodeList As List(Of AssNode), ByVal atNodeList As List(Of SipStdNode)) As String
        For Each atNde In atNodeList
            Return atNde.Term.Name
        Next
        For Each assNde In assNodeList
            Return assNde.Ass.Name
        Next
        Return "New Group"
    End Function
    ''' <summary>
    ''' Reuses a mapped node or creates and registers one for each result, then replaces its
    ''' children with the result's ass list; the nodes are returned in SearchGroups order.
    ''' </summary>
    Public Function LoadSearch(ByVal searchText As String) As List(Of UserAssGrpNode)
        Dim rv As New List(Of UserAssGrpNode)
        For Each grp As GroupAndAss In m_userass.SearchGroups(searchText)
            Dim grpNd As UserAssGrpNode
            If Not (m_agidToNode.ContainsKey(grp.grp.ID)) Then
                grpNd = New UserAssGrpNode(grp.grp)
                Root.AddChild(grpNd)
                m_agidToNode.Add(grp.grp.ID, grpNd)
            Else
                grpNd = m_agidToNode.Item(grp.grp.ID)
            End If
            rv.Add(grpNd)
            grpNd.SetChilds(grp.ass.ToArray)
        Next
        Return rv

    End Function
    ''' <summary>
    ''' Throws KeyNotFoundException for an ID not in the map.
    ''' </summary>
    Public Function GetGroupName(ByVal Id As Long) As String
        Return m_agidToNode.Item(Id).Group.Name
    End Function

    Private Function GetGroupNodesFromArray(nodes() As ModelInterfaces.Node) As List(Of UserAssGrpNode)
        Dim rv As New List(Of UserAssGrpNode)
        For Each nd In nodes
            If TypeOf (nd) Is UserAssGrpNode Then
                rv.Add(DirectCast(nd, UserAssGrpNode))
            End If
        Next
        Return rv

    End Function

End Class
