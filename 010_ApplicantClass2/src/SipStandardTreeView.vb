' Holds the flat list of applicant nodes for one tree, keyed by AtId in m_atidtonode so that each
' term appears at most once. ExecuteSearch and ShowAt clear the dictionary and the root's children
' before adding. IsAssigned lets one view test another's keys, and the two-argument AddSipStd uses
' that to mark terms already present in the assigned view.
Imports SipServerComm
Imports SipServerComm.UserAss

Public Class SipStandardTreeView
    Inherits ModelInterfaces.NodeTreeView

    Protected m_atidtonode As Dictionary(Of Integer, SipStdNode)

    Public Sub New()
        MyBase.New(False)
        m_atidtonode = New Dictionary(Of Integer, SipStdNode)
    End Sub

    Public Sub Clear()

        ' The dictionary and the root's children are cleared together; a stale key would otherwise
        ' block re-adding a term whose node is gone.
        m_atidtonode.Clear()
        Root.ClearChilds()
    End Sub

    Public Sub ExecuteSearch(ByVal srchExp As String, ByVal viewWithAssigned As SipStandardTreeView)
        Clear()

        Dim sipUserAss As UserAss = New UserAss()
        Dim adr As SipStdTerm
        ' Results are added in the order returned, and a repeated AtId keeps only its first node.
        For Each adr In sipUserAss.Search(srchExp, 0L)
            AddSipStd(adr, viewWithAssigned)
        Next
    End Sub
    Public Sub ShowAt(ByVal at As UserAss.SipStdTerm, ByVal viewWithAssigned As SipStandardTreeView)
        Clear()
        AddSipStd(at, viewWithAssigned)
    End Sub
    Public Sub AddSipStd(ByVal sipStd As SipStdTerm)
        If Not m_atidtonode.ContainsKey(sipStd.AtId) Then
            Dim nde As SipStdNode = New SipStdNode(sipStd, True)
            Root.AddChild(nde)
            m_atidtonode.Add(sipStd.AtId, nde)
        End If

    End Sub
    Public Sub AddSipStd(ByVal sipStd As SipStdTerm, ByVal viewWithAssigned As SipStandardTreeView)
        If Not m_atidtonode.ContainsKey(sipStd.AtId) Then
            Dim nde As SplittedSipStdNode = New SplittedSipStdNode(sipStd)
            Root.AddChild(nde)
            m_atidtonode.Add(sipStd.AtId, nde)
            ' The AddRel call is made only for newly added terms, and only when the other view
            ' already holds that AtId.
            If viewWithAssigned.IsAssigned(sipStd.AtId) Then
                sipStd.AddRel(-1)
            End If
        End If

    End Sub
    Public Sub RemoveSipStd(ByVal sipStd As SipStdTerm)
        If m_atidtonode.ContainsKey(sipStd.AtId) Then
            Root.RemoveChild(m_atidtonode(sipStd.AtId))
            m_atidtonode.Remove(sipStd.AtId)
        End If
    End Sub

    Public Function IsAssigned(ByVal atid As Integer)
        Return m_atidtonode.ContainsKey(atid)
    End Function

End Class
