''' <summary>
''' Fetches the network groups visible to a user. GetGroupList sends a one-row request holding the
''' user id and turns the reply into a dictionary of groups keyed by group id. Groups are read from
''' the inusrgrp table first, and members from inUsrGrpRel afterwards. A group must already be in
''' the dictionary for its users to be attached.
''' </summary>
Public Class SipNetworkGroup

    Public Function GetGroupList(usrId As Long) As NetworkGroupList
        Dim resStr As String
        resStr = SimpleInterface.GetServerResponse(ServerObject.Type.InGetAdminInfo, CreateReqXML(usrId))
        Return CreateNetworkGroupFromXML(resStr)
    End Function

    Private Function CreateNetworkGroupFromXML(xml As String) As NetworkGroupList
        Dim resList As New NetworkGroupList
        Dim resMng As New IxsaLix.Data.XML.Manager(xml)
        Dim tmpGrpId As Long

        If resMng.IsValid Then
            If resMng.SetTable("inusrgrp") Then
                While (Not resMng.EOF)
                    ' A usrGrpId repeated in inusrgrp makes Add throw, because group ids are the
                    ' dictionary keys.
                    resList.Add(resMng.ValNum("usrGrpId"), New NetworkGroup(resMng.ValNum("usrGrpId"), resMng.ValStr("grpTerm")))
                    resMng.MoveNext()
                End While
            End If

            If resMng.SetTable("inUsrGrpRel") Then
                While (Not resMng.EOF)
                    tmpGrpId = resMng.ValNum("usrGrpId")
                    ' Relation rows naming a group that inusrgrp did not list are skipped.
                    If resList.ContainsKey(tmpGrpId) Then
                        ' A user listed twice for one group is added once, and users are created
                        ' with an empty name.
                        If Not (resList(tmpGrpId).UserList.ContainsKey(resMng.ValNum("usrId"))) Then
                            resList(tmpGrpId).UserList.Add(resMng.ValNum("usrId"), New IxsaLix.Types.User(resMng.ValNum("usrId"), ""))
                        End If
                    End If

                    resMng.MoveNext()
                End While
            End If
        End If

        Return resList
    End Function

    Private Function CreateReqXML(usrId As Long) As String
        Dim xmlMng As New IxsaLix.Data.XML.Manager

        xmlMng.AddTable("info")
        xmlMng.AddField("usrid")

        xmlMng.AddNew()
        xmlMng.ValNum("usrid") = usrId

        Return xmlMng.Source
    End Function

End Class


Public Class NetworkGroupList
    Inherits Dictionary(Of Long, NetworkGroup)

End Class

Public Class NetworkGroup
    Public Id As Long = 0
    Public Name As String = ""
    ''' <summary>
    ''' Keyed by user id and created by both constructors, so it is never Nothing on a new instance.
    ''' </summary>
    Public UserList As Dictionary(Of Long, IxsaLix.Types.User)

    Public Sub New()
        UserList = New Dictionary(Of Long, IxsaLix.Types.User)
    End Sub

    Public Sub New(inId As Long, inName As String)
        UserList = New Dictionary(Of Long, IxsaLix.Types.User)
        Id = inId
        Name = inName
    End Sub
End Class
