' Writes a legal-status condition by joining SrchFld7_1 with SrchFld7 on idx. The operator comes
' from the first row, and every row's rsId is listed in the rslst attribute of an in-comparison
' prs column.
Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMLegalStatus : Inherits ConditionMaker

	Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
		Dim db As New IxsaLix.Data.Database.Connector
		Dim strLegalStatus As String = ""
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim qs As String
		Dim sb As New Text.StringBuilder
		
		If db.Connect(dbPath) = False Then Return
		
		qs = "select * from SrchFld7_1 s1, SrchFld7 s2 where " & _
			"s1.idx = s2.idx and s1.idx = " & srchId.ToString()
		rs = db.GetRecordSet(qs)
		If rs IsNot Nothing Then
			rs.ReadNext()
			SetOperator(rs)
			
			prs.xmlSrch.AddBrk(pos, "ls")
			
			' Rewinds so the loop also covers the row already read for the operator.
			rs.Reset()
			
			While rs.ReadNext
				sb.Append(",").Append(rs.ValStr("rsId"))
			End While
			
			strLegalStatus = sb.ToString
			' Strips the leading comma each id was given; with no rows rslst stays empty.
			If strLegalStatus.Length > 0 Then strLegalStatus = strLegalStatus.Substring(1)

			prs.xmlSrch.AddCol("prs", 0, xmlSearch.compareType.xsIn)
			prs.xmlSrch.AddMoreAttribute("rslst", strLegalStatus)
			prs.xmlSrch.CloseCol()
			prs.xmlSrch.CloseBrk()
			
			rs.Close()
		End If
		
		db.Close()
	End Sub
End Class
