' Requests the patents of a stored server result set, either the whole set or a window given by
' start and count. Each call builds an info table and a par table and returns the server's raw
' reply string.
Imports IxsaLix.Types
Imports IxsaLix.Data.XML
Imports IxsaLix.Search
Imports IxsaLix.Diagnostics

Public Class SipResultSetLoader

#Region "Private Members"

    Private meSimpleItf As SimpleInterface = Nothing

#End Region

#Region "Constructor"

    Public Sub New(inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

#End Region

#Region "Public Functions"

    Public Function Load(usrId As Long, inResSet As SipResultSet) As String
        ' The window starts at 0 and spans the set's Count, so a set whose Count is still 0 asks
        ' for zero rows.
        Return LoadPatents(usrId, inResSet, 0, inResSet.Count)
    End Function

    Public Function LoadPatents(usrId As Long, inResSet As SipResultSet, start As Long, count As Long) As String
        Dim reqMng As New Manager
        reqMng.AddTable("info")
        reqMng.AddField("usrId")
        reqMng.AddField("staticresult")
        reqMng.AddNew()
        reqMng.ValNum("usrid") = usrId
        reqMng.ValBool("staticresult") = True

        reqMng.AddTable("par")
        reqMng.AddField("min")
        reqMng.AddField("cnt")
        reqMng.AddField("svrtabid")
        reqMng.AddField("content")
        reqMng.AddField("image")
        reqMng.AddField("abst")
        reqMng.AddField("usrid")
        reqMng.AddNew()
        ' min and cnt describe the window, for example start 40 and count 20 request rows from
        ' offset 40 onward, 20 at most.
        reqMng.ValNum("min") = start
        reqMng.ValNum("cnt") = count
        reqMng.ValNum("svrtabid") = inResSet.Id
        reqMng.ValNum("usrid") = usrId
        ' Only content is set to True here.
        reqMng.ValBool("content") = True

        Return SimpleInterface.GetServerResponseF(ServerObject.Type.SBODbSearchMore, reqMng.Source, False)
    End Function


#End Region


End Class
