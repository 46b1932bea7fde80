' Tracks which group nodes are checked in a checkable tree, keyed by group ID. SetSelected
' preloads IDs with no node, GetIsChecked fills in the node when the tree asks about it, and
' SwapIsChecked toggles membership. The results are read back as IDs or as ID-name pairs.
Imports SipControls2
Imports ModelInterfaces
Imports SipServerComm

Public Class GroupSelection
Implements ISelection

    Protected m_selection As New Generic.Dictionary(Of Integer, UserAssGrpNode)

    Public Sub New()
        m_selection = New Generic.Dictionary(Of Integer, UserAssGrpNode)
    End Sub

    Public Function CanCheck(ByVal valueObj As ModelInterfaces.IGetValue) As Boolean Implements SipControls2.ISelection.CanCheck
        ' Exact type match, so subclasses of UserAssGrpNode are not checkable.
        If valueObj.GetType Is GetType(UserAssGrpNode) Then Return True
        Return False
    End Function

    Public Function GetIsChecked(ByVal valueObj As ModelInterfaces.IGetValue) As Boolean Implements SipControls2.ISelection.GetIsChecked
        ' Expects a UserAssGrpNode; any other value leaves groupNode Nothing.
        Dim groupNode = TryCast(valueObj, UserAssGrpNode)
        If m_selection.ContainsKey(groupNode.Group.ID) Then
            m_selection.Item(groupNode.Group.ID) = groupNode
            Return True
        End If

        Return False
    End Function

    Public Function SwapIsChecked(ByVal valueObj As ModelInterfaces.IGetValue) As Boolean Implements SipControls2.ISelection.SwapIsChecked
        Dim groupNode = TryCast(valueObj, UserAssGrpNode)
        If m_selection.ContainsKey(groupNode.Group.ID) Then
            m_selection.Remove(groupNode.Group.ID)
        Else
            m_selection.Add(groupNode.Group.ID, groupNode)
        End If
        Return True
    End Function

    Public Sub SetSelected(ByVal idLst As Generic.List(Of IxsaLix.Types.KeyNameType))
        For Each pair In idLst
            ' Dictionary.Add throws on an ID already present, so idLst must hold no duplicates and
            ' must not repeat IDs already selected.
            m_selection.Add(pair.Id, Nothing)
        Next
    End Sub


    Public Function GetSelectedGroupIds() As Generic.List(Of Long)
        Dim lst = New Generic.List(Of Long)(m_selection.Count)
        For Each pair In m_selection
            lst.Add(pair.Key)
        Next
        Return lst
    End Function

    Public Function GetKntList() As Generic.List(Of IxsaLix.Types.KeyNameType)
        Dim lst = New Generic.List(Of IxsaLix.Types.KeyNameType)(m_selection.Count)
        For Each pair In m_selection
            ' After SetSelected with IDs 3 and 7, if only group 3's node has been seen, the list
            ' holds 3 with its name and 7 with Nothing.
            If pair.Value Is Nothing Then
                lst.Add(New IxsaLix.Types.KeyNameType(pair.Key, Nothing))
            Else
                lst.Add(New IxsaLix.Types.KeyNameType(pair.Key, pair.Value.Group.Name))
            End If
        Next
        Return lst
    End Function


End Class
