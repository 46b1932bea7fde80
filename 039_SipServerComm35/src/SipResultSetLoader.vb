' Asks the server for the stored patents of a result set and returns the raw response text. Load
' covers the whole set by passing 0 and the set's Count to LoadPatents. LoadPatents builds an info
' row and a par row holding the offset, row count and set id, and sends them as an SBODbSearchMore
' request.
Imports IxsaLix.Data.XML

Public Class SipResultSetLoader

#Region "Private Properties"
    Private meSimpleItf As SimpleInterface = Nothing
#End Region

#Region "Public Functions"
    Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    Public Function Load(ByVal usrId As Long, ByVal inResSet As SipResultSet) As String
        ' A set built without a count keeps Count 0, and that value is sent as cnt.
        Return LoadPatents(usrId, inResSet, 0, inResSet.Count)
    End Function
    Public Function LoadPatents(ByVal usrId As Long, ByVal inResSet As SipResultSet, ByVal start As Long, ByVal count As Long) As String
        Dim xMan As New Manager

        xMan.AddTable("info")
        xMan.AddField("usrId")
        xMan.AddField("staticresult")
        xMan.AddNew()
        xMan.set_ValNum("usrid", usrId)
        xMan.set_ValBool("staticresult", True)

        xMan.AddTable("par")
        xMan.AddField("min")
        xMan.AddField("cnt")
        xMan.AddField("svrtabid")
        xMan.AddField("content")
        xMan.AddField("image")
        xMan.AddField("abst")
        xMan.AddField("usrid")

        xMan.AddNew()

        ' min is the offset of the first row and cnt the number of rows to return; Load uses 0 and
        ' the set's full Count.
        xMan.set_ValNum("min", start)
        xMan.set_ValNum("cnt", count)
        xMan.set_ValNum("svrtabid", inResSet.Id)
        xMan.set_ValNum("usrid", usrId)
        xMan.set_ValBool("content", True)

        Return meSimpleItf.GetServerResponseF(ServerObject.Type.SBODbSearchMore, xMan.Source, False)
    End Function
#End Region
End Class

''' <summary>
''' Identifies a server result set by Id; Name and Count stay empty and 0 when the chosen
''' constructor does not set them.
''' </summary>
Public Class SipResultSet
    Public Name As String = ""
    Public Id As Long = 0
    Public Count As Long = 0

    Public Sub New(ByVal inId As Long)
        Id = inId
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inName As String)
        Id = inId
        Name = inName
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inCount As Long)
        Id = inId
        Count = inCount
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inName As String, ByVal inCount As Long)
        Id = inId
        Name = inName
        Count = inCount
    End Sub
End Class
