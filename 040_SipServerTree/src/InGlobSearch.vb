Imports IxsaLix.Data.XML
Imports SipServerComm

Namespace Global.InGlobSearch

    ''' <summary>
    ''' The user's stored searches, which the segment details offer to link to a segment
    ''' (InGlobSearch, the client's search part, is absent; written from its callers in
    ''' FormSegmentDetails of 040 and 041). The list comes from the server's stored-search request
    ''' (ServerObject.Type.InGlobalSearch6): table "srch" with the columns id and name.
    ''' </summary>
    Public Class Itf

        Private meDbPath As String = ""
        Private meUsrId As Long = 0

        ''' <summary>
        ''' dbPath names a local search store; the callers pass "" for the server's list.
        ''' </summary>
        Public Sub Init(ByVal dbPath As String, ByVal usrId As Long)
            meDbPath = dbPath
            meUsrId = usrId
        End Sub

        ''' <summary>
        ''' Stored searches keyed by their id (Long). A reply that is no valid list gives Nothing,
        ''' with the reason in status.
        ''' </summary>
        Public Function OpenSearchList6(ByRef status As String) As Hashtable
            Dim xmlReq As New Manager
            Dim resp As String = ""
            Dim srchList As New Hashtable

            xmlReq.AddTable("info")
            xmlReq.AddField("usrid")
            xmlReq.AddNew()
            xmlReq.ValNum("usrid") = meUsrId

            SimpleInterface.ExecuteProcess(ServerObject.Type.InGlobalSearch6, xmlReq.Source, resp)

            Dim xmlRes As New Manager(resp)
            If Not xmlRes.IsValid Then
                status = xmlRes.LastMessage
                Return Nothing
            End If

            status = ""
            If xmlRes.SetTable("srch") Then
                Do While Not xmlRes.EOF
                    Dim srch As New IxsaLix.Types.Search.Object
                    srch.id = xmlRes.ValNum("id")
                    srch.name = xmlRes.ValStr("name")
                    srchList(srch.id) = srch
                    xmlRes.MoveNext()
                Loop
            End If

            Return srchList
        End Function

    End Class

End Namespace
