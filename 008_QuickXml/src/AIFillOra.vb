Imports IxsaLix.Data.Database
''' <summary>
''' Bulk writer for an Oracle database (usr/pw@db): the rows of one table at a time are buffered and
''' handed to RecordSet.ArrayInsert in batches of the size given to OpenTab, on the next OpenTab and
''' on CloseDb. The connection goes through the Connector, which opens usr/pw@db with OraOLEDB.
''' </summary>
Public Class AIFillOra
    Private oraDb As New Connector
    Private oraRs As RecordSet
    Private tabNme As String = ""
    Private batchSize As Integer = 1000
    Private rows As New List(Of RSValueList)

    Public Sub Init(ByVal usr As String, ByVal pw As String, ByVal db As String)
        oraDb.Connect(usr & "/" & pw & "@" & db)
    End Sub

    Public Sub OpenTab(ByVal inTabNme As String, ByVal inBatchSize As Integer)
        Flush()
        tabNme = inTabNme
        batchSize = inBatchSize
        oraRs = oraDb.GetRecordSet(tabNme)
    End Sub

    ''' <summary>
    ''' Starts a row; SetVal fills the row started last.
    ''' </summary>
    Public Sub AddNew()
        If rows.Count >= batchSize Then Flush()
        rows.Add(New RSValueList)
    End Sub

    Public Sub SetVal(ByVal colNme As String, ByVal val As Object)
        rows(rows.Count - 1)(colNme) = New RSKeyValue(colNme, val)
    End Sub

    Public Sub CloseDb()
        Flush()
        oraDb.Close()
    End Sub

    Private Sub Flush()
        If oraRs IsNot Nothing AndAlso rows.Count > 0 Then oraRs.ArrayInsert(tabNme, rows.ToArray, batchSize)
        rows.Clear()
    End Sub
End Class
