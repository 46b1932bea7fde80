' Writes a kind-of-document condition by joining SrchFld10_1 with SrchFld10 on idx. The operator
' comes from the first row, and every row's kdId goes into the kdlst attribute of an in-comparison
' kd column.
Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMKindOfDoc : Inherits ConditionMaker

	Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
		Dim db As New IxsaLix.Data.Database.Connector
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim qs As String
		Dim strKindsOfDoc As String = ""
		Dim sb As New Text.StringBuilder
		
		If db.Connect(dbPath) = False Then Return
		
		qs = "select * from SrchFld10_1 s1, SrchFld10 s2 where " & _
			 "s1.idx = s2.idx and s1.idx = " & srchId.ToString
		rs = db.GetRecordSet(qs)
		If rs IsNot Nothing Then
			rs.ReadNext()
			SetOperator(rs)
			
			prs.xmlSrch.AddBrk(pos, "kd")
			
			rs.Reset()
			
			While rs.ReadNext
				sb.Append(",").Append(rs.ValStr("kdId"))
			End While
			
			strKindsOfDoc = sb.ToString()
			' Each id was written with a leading comma, so the first character is dropped; ids 1
			' and 4 give "1,4", and no rows give an empty list.
			If strKindsOfDoc.Length > 0 Then strKindsOfDoc = strKindsOfDoc.Substring(1)

			prs.xmlSrch.AddCol("kd", 0, xmlSearch.compareType.xsIn)
			prs.xmlSrch.AddMoreAttribute("kdlst", strKindsOfDoc)
			
			prs.xmlSrch.CloseCol()
			prs.xmlSrch.CloseBrk()
			
			rs.Close()
		End If
		
		db.Close()
	End Sub
End Class
