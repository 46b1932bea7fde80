Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMPublicSegments : Inherits ConditionMaker

	Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
		Dim db As New IxsaLix.Data.Database.Connector
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim qs As String
		Dim sgtIdLst As String
		Dim sgtNameLst As String
		Dim sgtId As String
		
		sgtIdLst = ""
		sgtNameLst = ""
		sgtId = ""
		If db.Connect(dbPath) = False Then Return
		
		qs = "select * from SrchFld11 where idx = " & srchId.ToString
		rs = db.GetRecordSet(qs)
		If rs IsNot Nothing Then
			rs.ReadNext()
			SetOperator(rs)
			
			' sgtlst joins the ids with a comma, while sgtnamelist holds "id#term##" per row.
			' For example, ids 5 and 7 with terms A and B give "5,7" and "5#A##7#B##".
			rs.Reset()
			While rs.ReadNext
				sgtId = rs.ValStr("sgtid")
				sgtIdLst = sgtIdLst & If(sgtIdLst = "", "", ",") & sgtId
				sgtNameLst = sgtNameLst & sgtId & "#" & rs.ValStr("sgtterm") & "##"
			End While
			' The bracket is written even when there are no rows, and both lists are then empty.
			prs.xmlSrch.AddBrk(pos, "sgt")
			prs.xmlSrch.AddCol("insgt", 0, xmlSearch.compareType.xsIn)
			prs.xmlSrch.AddMoreAttribute("sgtlst", sgtIdLst)
			prs.xmlSrch.AddMoreAttribute("sgtnamelist", sgtNameLst)
			prs.xmlSrch.CloseCol()
			prs.xmlSrch.CloseBrk()
			
			rs.Close()
		End If
		
		db.Close()
	End Sub
End Class
