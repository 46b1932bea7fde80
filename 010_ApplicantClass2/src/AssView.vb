' Shows a read-only tree of standard terms for a result. LoadAss fetches the terms from the
' UserAss passed to the constructor and adds one SipStdNode per term under the root.
' onGroupDeleted walks the term level and the level below it to drop a deleted group's relation.
Imports SipServerComm

Public Class AssView
Inherits ModelInterfaces.NodeTreeView
    Protected m_userass As UserAss

    Public Sub New(ByVal userass As UserAss)
        MyBase.New(False)
        m_userass = userass
    End Sub

    ''' <summary>
    ''' Appends without clearing the root, so calling it twice lists the terms twice.
    ''' </summary>
    Public Sub LoadAss(ByVal resultid As Long)
        Dim terms() As UserAss.SipStdTerm = m_userass.GetResultTerms3(resultid)
        For Each term As UserAss.SipStdTerm In terms
            Dim stdNode As New SipStdNode(term)
            Root.AddChild(stdNode)
        Next
    End Sub

    ''' <summary>
    ''' Always False, so no drop is accepted.
    ''' </summary>
    Public Overrides Function CanInsertNodes(targetNode As ModelInterfaces.Node, insertPos As ModelInterfaces.InsertPos, draggedNodes() As ModelInterfaces.Node, sourceView As ModelInterfaces.NodeTreeView) As Boolean
        Return False
    End Function

    Public Overrides Sub InsertNodesInto(targetNode As ModelInterfaces.Node, insertPos As ModelInterfaces.InsertPos, nodes() As ModelInterfaces.Node, sourceView As ModelInterfaces.NodeTreeView)
    End Sub


#Region "Events"
    Public Sub onGroupDeleted(ByVal agid As Long)

        Dim termnode As SipStdNode
        Dim assnode As AssNode
        For Each termnode In m_rootNode.GetChilds
            termnode.Term.RemoveRel(agid)
            For Each assnode In termnode.GetChilds
                assnode.Ass.RemoveRel(agid)
            Next
        Next

    End Sub
#End Region
End Class
