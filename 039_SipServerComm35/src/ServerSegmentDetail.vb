' Fetches a segment's users, observed users and filters from the server in one request and maps
' the reply onto User objects and a filter table. ServerSegmentDetailXML builds the request. In
' the reply, 'usr' builds the user list, 'selusr' marks observed users and their mail flag,
' 'fltnet' fills the filter table and 'sgt' gives the active filter id. Users are returned as an
' array; the filters and the active id come back through the ByRef parameters.
Imports IxsaLix.Types

''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
''' <summary>Klasse zur Kommunikation mit dem Server für Segment-Informationen</summary>
''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
Public Class ServerSegmentDetail
    Private meSimpleItf As SimpleInterface = Nothing

    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    ''' ===========================================================================
    ''' <summary>liefert alle Member der uebergebenen Gruppe</summary>
    ''' ---------------------------------------------------------------------------
    ''' <param name="usrId">the Id of the User under observation</param>
    ''' <param name="usrPw">the Password of the User under observation</param>
    ''' <param name="sgtId">the Segment-ID, wichich Group we are working on</param>
    ''' <returns>alle Mitglieder der obersten Gruppe</returns>
    ''' ===========================================================================
    Public Function GetAllUsrAndFilter(ByVal usrId As Long, ByVal usrPw As String, ByVal sgtId As Long, ByRef filterLst As Hashtable, ByRef actFilterId As Long) As User()
        Dim myXml As New ServerSegmentDetailXML()
        Dim returnXML As String = meSimpleItf.GetServerResponse(ServerObject.Type.InSgtDetail, myXml.GetAllUsrInGrpXML(usrId, usrPw, sgtId))
        Dim res As New List(Of User)

        Dim myUsr As User
        Dim myXmlManager As New IxsaLix.Data.XML.Manager(returnXML)
        If myXmlManager.IsValid Then
            If myXmlManager.SetTable("usr") Then
                While Not myXmlManager.EOF
                    myUsr = New User(myXmlManager.ValNum("usrId"), myXmlManager.ValStr("usrNme"))
                    myUsr.Email = myXmlManager.ValStr("email")
                    myUsr.SurName = myXmlManager.ValStr("nme")
                    myUsr.PreName = myXmlManager.ValStr("preNme")
                    res.Add(myUsr)
                    myXmlManager.MoveNext()
                End While
            End If
            'Zu ueberwachende Benutzer setzen
            If myXmlManager.SetTable("selusr") Then
                ' Each selusr row flags the first user with that id, and ids missing from the usr
                ' list are skipped. An emailflag of 1 turns mail on and any other value turns it
                ' off; users without a selusr row keep the flags they were built with.
                While Not myXmlManager.EOF
                    For Each myUsr In res
                        If myUsr.Id = myXmlManager.ValNum("usrid") Then
                            myUsr.FamObsActive = True
                            If myXmlManager.ValNum("emailflag") = 1 Then
                                myUsr.FamObsMailActive = True
                            Else
                                myUsr.FamObsMailActive = False
                            End If
                            Exit For
                        End If
                    Next
                    myXmlManager.MoveNext()
                End While
            End If
            'hier sind die Filterdaten zu unserer Gruppe
            If myXmlManager.SetTable("fltnet") Then
                ' A table passed in by the caller is reused, and Hashtable.Add throws if a filter
                ' id, or the -1 added below, is already in it.
                If filterLst Is Nothing Then filterLst = New Hashtable
                While Not myXmlManager.EOF
                    filterLst.Add(CType(myXmlManager.ValNum("filterid"), Integer), myXmlManager.ValStr("name"))
                    myXmlManager.MoveNext()
                End While
            End If
            ' The -1 'none' entry is added whenever the reply is valid, even without a fltnet
            ' table, so the list always offers a no-filter choice in that case.
            If filterLst Is Nothing Then filterLst = New Hashtable
            filterLst.Add(-1, "none")
            'hier ist die aktive FilterId
            If myXmlManager.SetTable("sgt") Then
                ' If several sgt rows exist, the last one wins, and a stored 0 becomes -1 to match
                ' the 'none' entry. Without an sgt table, actFilterId keeps the caller's value.
                While Not myXmlManager.EOF
                    actFilterId = myXmlManager.ValNum("stdfltid")
                    myXmlManager.MoveNext()
                End While
                If actFilterId = 0 Then actFilterId = -1
            End If

        End If
        ' An invalid reply gives an empty array and leaves filterLst and actFilterId untouched.
        Return res.ToArray()
    End Function

End Class
