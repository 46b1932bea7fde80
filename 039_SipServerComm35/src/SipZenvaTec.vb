' Sends a user's tree id, name and password with a list of member ids to the server's
' SBOGetNetworkInfo process, and turns the returned "Family" table into SipPatentMember objects.
' Only the identity fields cc, docno, kd, memid, docid and famid are filled; every other member
' field keeps its default.
Imports IxsaLix.Data.XML

Public Class SipZenvaTec

#Region "Public Properties"
    Public Function GetZenvaTec(ByVal user As IxsaLix.Types.User, ByVal memids As Long()) As SipPatentMember()
        Dim smpItf As New SimpleInterface
        Dim reqStr As String = ""
        Dim resStr As String = ""

        reqStr = GetZenvaTecReqStr(user, memids)
        ' Returns Nothing when the call fails.
        If smpItf.ExecuteProcess(ServerObject.Type.SBOGetNetworkInfo, reqStr, resStr) Then
            Return GetZenvaTecResStr(resStr)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' memberLst starts as Nothing and grows by one slot per row through ReDim Preserve. An invalid
    ''' response, a missing Family table or a table with no rows therefore all give Nothing rather
    ''' than an empty array.
    ''' </summary>
    Private Function GetZenvaTecResStr(ByVal resStr As String) As SipPatentMember()
        Dim xMan As New Manager(resStr)
        Dim memberLst As SipPatentMember() = Nothing
        Dim idx As Long = 0

        If xMan.IsValid Then
            If xMan.SetTable("Family") Then
                While Not xMan.EOF
                    ReDim Preserve memberLst(idx)
                    memberLst(idx) = New SipPatentMember
                    memberLst(idx).CC = xMan.get_ValStr("cc")
                    memberLst(idx).DocNo = xMan.get_ValStr("docno")
                    memberLst(idx).KD = xMan.get_ValStr("kd")
                    memberLst(idx).MemId = xMan.get_ValNum("memid")
                    memberLst(idx).DocId = xMan.get_ValNum("docid")
                    memberLst(idx).FamId = xMan.get_ValNum("famid")
                    xMan.MoveNext()
                    idx += 1
                End While
            End If
        End If
        Return memberLst
    End Function

    Private Function GetZenvaTecReqStr(ByVal user As IxsaLix.Types.User, ByVal memids As Long()) As String
        Dim xMan As New Manager

        xMan.AddTable("info")
        xMan.AddField("action")
        xMan.AddField("docid")
        xMan.AddField("treeid")
        xMan.AddField("usrnme")
        xMan.AddField("pw")

        xMan.AddNew()
        xMan.set_ValNum("action", 2)
        xMan.set_ValNum("treeid", user.TreeId)
        ' The name is read through the KeyNameType view of user.
        xMan.set_ValStr("usrnme", DirectCast(user, IxsaLix.Types.KeyNameType).Name)
        xMan.set_ValStr("pw", user.PW)

        xMan.AddTable("memlst")
        xMan.AddField("memid")

        ' memids must not be Nothing; each id becomes one memlst row.
        For Each memid As Int64 In memids
            xMan.AddNew()
            xMan.set_ValNum("memid", memid)
        Next

        Return xMan.Source

    End Function
#End Region
End Class
