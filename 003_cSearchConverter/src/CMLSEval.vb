' Turns the flags of the SrchFld12 row into a comma-separated list of state codes and writes it as
' an in-comparison value on an rs column, after setting the operator.
Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMLSEval : Inherits ConditionMaker

	Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
		Dim db As New IxsaLix.Data.Database.Connector
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim qs As String
	
		Dim strState As String = ""
		
		If db.Connect(dbPath) = False Then Return
		
		qs = "select * from SrchFld12 where idx = " & srchId.ToString()
		rs = db.GetRecordSet(qs)
		If rs IsNot Nothing Then
			rs.ReadNext()
			SetOperator(rs)
			
			' Each nonzero flag appends its codes, and ChkNotSpec adds both 0 and 1, so ChkNotSpec
			' plus ChkGrant gives ",0,1,4" and then "0,1,4".
			If rs.ValNum("ChkNotSpec") Then strState = strState & ",0,1"
			If rs.ValNum("ChkPub") Then strState = strState & ",2"
			If rs.ValNum("ChkGrant") Then strState = strState & ",4"
			If rs.ValNum("ChkDead") Then strState = strState & ",8"
			If rs.ValNum("ChkUtil") Then strState = strState & ",16"
			
			' With no flag set no bracket is written, though the operator is still taken from the
			' row.
			If strState.Length > 0 Then
				strState = strState.Substring(1)
				prs.xmlSrch.AddBrk(pos, "lsEval")
				prs.xmlSrch.AddCol("rs", 0, xmlSearch.compareType.xsDefault)
				prs.xmlSrch.AddVal(strState, 0, xmlSearch.compareType.xsIn)
				prs.xmlSrch.CloseCol()
				prs.xmlSrch.CloseBrk()
			End If
			
			rs.Close()
		End If
		
		db.Close()
	End Sub
End Class
