' Writes a result-set condition from the SrchFld9 rows for this search and position. The operator
' comes from the first row, followed by two parallel comma-separated lists: resId values for
' rstsetlst and allfammem values for rstsetfamlst.
Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMResultSet : Inherits ConditionMaker

	Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
		Dim db As New IxsaLix.Data.Database.Connector
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim qs As String
		Dim resIdLst As String = ""
		Dim resNameLst As String = ""
		
		Dim allFamMemLst As String = ""
		If db.Connect(dbPath) = False Then Return
		
		qs = "select * from SrchFld9 where idx = " & _
			   srchId.ToString & " and seq = " & pos.ToString
		rs = db.GetRecordSet(qs)
		If rs IsNot Nothing Then
			rs.ReadNext()
			SetOperator(rs)
			
			prs.xmlSrch.AddBrk(pos, "resSet")
			' The first row, already read for the operator, is added here because the loop below
			' continues from the second row without a Reset.
			resIdLst = resIdLst & "," & rs.ValStr("resId")
			allFamMemLst = allFamMemLst & "," & rs.ValStr("allfammem")
			While rs.ReadNext
				resIdLst = resIdLst & "," & rs.ValStr("resId")
				allFamMemLst = allFamMemLst & "," & rs.ValStr("allfammem")
			End While
			' Drops the leading comma, so rows with resId 3 and 8 give "3,8".
			If resIdLst.Length > 0 Then resIdLst = resIdLst.Substring(1)
			If allFamMemLst.Length > 0 Then allFamMemLst = allFamMemLst.Substring(1)
			
			prs.xmlSrch.AddCol("resultset", 0, xmlSearch.compareType.xsIn)
			prs.xmlSrch.AddMoreAttribute("rstsetlst", resIdLst)
			prs.xmlSrch.AddMoreAttribute("rstsetfamlst", allFamMemLst)
			' resNameLst is never filled, so resnamelist is written as an empty string.
			prs.xmlSrch.AddMoreAttribute("resnamelist", resNameLst)
			prs.xmlSrch.CloseCol()
			prs.xmlSrch.CloseBrk()
			
			rs.Close()
		End If
		
		db.Close()
	End Sub
End Class
