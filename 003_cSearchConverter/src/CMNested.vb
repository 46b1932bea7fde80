' Reads only the operator for a nested field and writes no XML; SearchConvereter loads and
' converts the nested searches from SrchFld14 itself.
Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMNested : Inherits ConditionMaker

    Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
        Dim db As New IxsaLix.Data.Database.Connector
        Dim rs As IxsaLix.Data.Database.RecordSet
        Dim qs As String
        If db.Connect(dbPath) = False Then Return

        qs = "select * from SrchFld14 where " & _
             "idx = " & srchId.ToString
        rs = db.GetRecordSet(qs)
        If rs IsNot Nothing Then
            rs.ReadNext()
            ' The query matches idx only, so the operator comes from the first row of any seq.
            SetOperator(rs)
            rs.Close()
        End If

        db.Close()
    End Sub

End Class
