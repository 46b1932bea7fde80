' Writes a free-text condition from the SrchFld1 row. After setting the operator, it adds one
' column per set flag inside a single ft bracket, and each column carries the same txt value.
Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMPhrase : Inherits ConditionMaker

	Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
		Dim db As New IxsaLix.Data.Database.Connector
		Dim opOr As Integer
		Dim expr As String = ""
		Dim Term As String
		Dim qs As String
		Dim tmpIn As String
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim Txt As String = ""
		
		tmpIn = ""
		Term = ""
		opOr = 0
		Dim qIn As String
		Dim colName As String
		qIn = ""
		colName = ""
		
		If db.Connect(dbPath) = False Then Return
		
		qs = "select * from SrchFld1 where idx = " & srchId.ToString
		rs = db.GetRecordSet(qs)
		If rs IsNot Nothing Then
			rs.ReadNext()
			SetOperator(rs)
			
			prs.xmlSrch.AddBrk(pos, "ft")
			Txt = rs.ValStr("txt")
			qIn = Txt
			
			' Each set flag among tit, abst, clm and dsc adds its own column in this order; with
			' none set, the ft bracket is written empty.
			If rs.ValNum("tit") Then AddOp(prs, qIn, "ntitle")
			If rs.ValNum("abst") Then AddOp(prs, qIn, "nabst")
			If rs.ValNum("clm") Then AddOp(prs, qIn, "nclm")
			If rs.ValNum("dsc") Then AddOp(prs, qIn, "ndsc")
			
			prs.xmlSrch.CloseBrk()
			rs.Close()
		End If
		
		db.Close()
	End Sub
	
	Private Sub AddOp(ByRef prs As Common.Parse, ByVal qIn As String, ByVal colName As String)
		' Writes one column holding the text in attribute d1, passing 1 as AddCol's second
		' argument where the other makers pass 0.
		prs.xmlSrch.AddCol(colName, 1, xmlSearch.compareType.xsDefault)
		prs.xmlSrch.AddMoreAttribute("d1", qIn)
		prs.xmlSrch.CloseCol()
	End Sub
End Class
