' Writes an IPC condition for the field at position pos from its SrchFld0 rows. The operator and
' the column flags come from the first row, and the segment ids come from every row.
Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMIPC : Inherits ConditionMaker

	Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
		Dim db As New IxsaLix.Data.Database.Connector
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim qs As String
		Dim sb As New Text.StringBuilder("")
		Dim idx As Long = 0
		
		If db.Connect(dbPath) = False Then Return
		
		qs = "select * from SrchFld0 where idx = " & _
			srchId.ToString & " and seq = " & pos.ToString
		rs = db.GetRecordSet(qs)
		If rs IsNot Nothing Then
			rs.ReadNext()
			SetOperator(rs)
			
			prs.xmlSrch.AddBrk(pos, "ipc")
			
			' Rewinds after the operator read so the loop covers every row, with sgtid values
			' appended back to back. MoveFirst then positions on the first row before the flags
			' are read.
			rs.Reset()
			While rs.ReadNext
				sb.Append(rs.ValStr("sgtid"))
				idx += 1
			End While
			rs.MoveFirst()
			
			' An OptIpc of 2 picks the ipcac column; any other value picks ipca.
			If rs.ValNum("OptIpc") = 2 Then
				prs.xmlSrch.AddCol("ipcac", 0, xmlSearch.compareType.xsIn)
			Else
				prs.xmlSrch.AddCol("ipca", 0, xmlSearch.compareType.xsIn)
			End If
			
			prs.xmlSrch.AddMoreAttribute("ipclsta", sb.ToString())
			
			If rs.ValNum("chkSmart") <> 0 Then
				prs.xmlSrch.AddMoreAttribute("smartsel", "True")
			Else
				prs.xmlSrch.AddMoreAttribute("smartsel", "false")
			End If
			
			prs.xmlSrch.CloseCol()
			prs.xmlSrch.CloseBrk()
			
			rs.Close()
		End If
		
		db.Close()
	End Sub
End Class
