' Fetches a user's network groups from the server and builds them into a dictionary of groups,
' each with its member users. GetGroupList sends a one-row info request. CreateNetworkGroupFromXML
' then reads the group table first and attaches users from the relation table afterwards, because
' a group must already be in the list before its users can be added.
Imports System.Xml
Imports IxsaLix.Data
Imports IxsaLix.Types

Public Class SipNetworkGroup

#Region "Private Properties"
    Private meSimpleItf As SimpleInterface = Nothing
#End Region

#Region "Public Functions"
    Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub
    Public Function GetGroupList(ByVal usrId As Int64) As NetworkGroupList
        Dim retXml As String = ""
        retXml = meSimpleItf.GetServerResponse(ServerObject.Type.InGetAdminInfo, CreateReqXML(usrId))
        Return CreateNetworkGroupFromXML(retXml)
    End Function
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' An invalid response yields an empty list rather than Nothing. A repeated usrGrpId in the
    ''' inusrgrp table would make Add throw.
    ''' </summary>
    Private Function CreateNetworkGroupFromXML(ByVal xml As String) As NetworkGroupList
        Dim xMan As New IxsaLix.Data.XML.Manager(xml)
        Dim ngrLst As New NetworkGroupList

        If xMan.IsValid Then
            If xMan.SetTable("inusrgrp") Then
                While Not xMan.EOF
                    ngrLst.Add(xMan.get_ValNum("usrGrpId"), New NetworkGroup(xMan.get_ValNum("usrGrpId"), xMan.get_ValStr("grpTerm")))
                    xMan.MoveNext()
                End While
            End If

            ' Relation rows for a group not in the list are skipped, and a user already in the
            ' group is not added twice; users get only their id and an empty name.
            If xMan.SetTable("inUsrGrpRel") Then
                While Not xMan.EOF
                    Dim grpId As Int64 = xMan.get_ValNum("usrGrpId")
                    If ngrLst.ContainsKey(grpId) Then
                        If Not ngrLst.Item(grpId).UserList.ContainsKey(xMan.get_ValNum("usrId")) Then
                            ngrLst.Item(grpId).UserList.Add(xMan.get_ValNum("usrId"), New IxsaLix.Types.User(xMan.get_ValNum("usrId"), ""))
                        End If
                    End If
                    xMan.MoveNext()
                End While
            End If
        End If
        Return ngrLst
    End Function
    Private Function CreateReqXML(ByVal usrId As Int64) As String
        Dim xmlMan As IxsaLix.Data.XML.Manager = New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("usrid")

        xmlMan.AddNew()
        xmlMan.set_ValNum("usrid", usrId)
        Return xmlMan.Source
    End Function
#End Region

End Class

''' <summary>
''' Groups keyed by their usrGrpId.
''' </summary>
Public Class NetworkGroupList
    Inherits Dictionary(Of Int64, NetworkGroup)
End Class

Public Class NetworkGroup
    Public Id As Int64 = 0
    Public Name As String = ""
    Public UserList As Dictionary(Of Int64, IxsaLix.Types.User)

    ''' <summary>
    ''' Both constructors create UserList, so it is never Nothing after construction.
    ''' </summary>
    Public Sub New()
        UserList = New Dictionary(Of Int64, IxsaLix.Types.User)
    End Sub

    Public Sub New(ByVal inId As Int64, ByVal inName As String)
        UserList = New Dictionary(Of Int64, IxsaLix.Types.User)
        Id = inId
        Name = inName
    End Sub
End Class
