' Builds a date condition from the SrchFld2 row: flags pick the comparison and the date column,
' and two year/month/day triples become dates. Each date is written both as an OLE Automation
' number in attributes d1 and d2, where 0 leaves that end open, and as an MM/dd/yyyy value under
' the column.
Option Strict Off
Option Explicit On

Imports LngSelect.cLngStrings

Public Class CMPeriod : Inherits ConditionMaker

	Public Overrides Sub CreateXML(ByRef prs As Common.Parse, ByVal pos As Long)
		Dim db As New IxsaLix.Data.Database.Connector
		Dim rs As IxsaLix.Data.Database.RecordSet
		Dim qs As String
		Dim cmpTyp As xmlSearch.compareType
		
		Dim strTmp As String = ""
		
		If db.Connect(dbPath) = False Then Return
		
		qs = "select * from SrchFld2 where idx = " & _
			  srchId.ToString
		rs = db.GetRecordSet(qs)
		If rs IsNot Nothing Then
			rs.ReadNext()
			SetOperator(rs)
			
			' The first set flag wins, in the order checked; with none set, cmpTyp keeps its
			' default value. The column name below follows the same rule.
			If rs.ValNum("peri1") Then
				cmpTyp = xmlSearch.compareType.xsBetween
			ElseIf rs.ValNum("peri2") Then 
				cmpTyp = xmlSearch.compareType.xsLowerThan
			ElseIf rs.ValNum("peri3") Then 
				cmpTyp = xmlSearch.compareType.xsGreaterThan
			ElseIf rs.ValNum("peri4") Then 
				cmpTyp = xmlSearch.compareType.xsEqual
			End If
			
			If rs.ValNum("priDat") Then 
				strTmp = "filed"
			ElseIf rs.ValNum("pbDat") Then 
				strTmp = "pubdat"
			ElseIf rs.ValNum("prioDat") Then 
				strTmp = "priodat"
			ElseIf rs.ValNum("fstPubDat") Then 
				strTmp = "first"
			ElseIf rs.ValNum("fstGrantDat") Then 
				strTmp = "fstgrantdat"
			ElseIf rs.ValNum("lclDbFamDat") Then 
				strTmp = "famDat"
			ElseIf rs.ValNum("lclDbMemDat") Then 
				strTmp = "memdat"
			End If
			prs.xmlSrch.AddBrk(pos, strTmp)
			prs.xmlSrch.AddCol(strTmp, 0, cmpTyp)
			
			Dim st1, st2 As Date
			st1 = MakeDate(rs.ValStr("year1"), rs.ValStr("mon1"), rs.ValStr("day1"))
			st2 = MakeDate(rs.ValStr("year2"), rs.ValStr("mon2"), rs.ValStr("day2"))
			
			' Only the between case uses the second date; the other cases take st1 alone.
			If cmpTyp = xmlSearch.compareType.xsGreaterThan Then 
				prs.xmlSrch.AddMoreAttribute("d1", st1.ToOADate())
				prs.xmlSrch.AddMoreAttribute("d2", "0")
			ElseIf cmpTyp = xmlSearch.compareType.xsLowerThan Then 
				prs.xmlSrch.AddMoreAttribute("d1", "0")
				prs.xmlSrch.AddMoreAttribute("d2", st1.ToOADate())
			ElseIf cmpTyp = xmlSearch.compareType.xsEqual Then 
				prs.xmlSrch.AddMoreAttribute("d1", st1.ToOADate())
				prs.xmlSrch.AddMoreAttribute("d2", st1.ToOADate())
			ElseIf cmpTyp = xmlSearch.compareType.xsBetween Then 
				prs.xmlSrch.AddMoreAttribute("d1", st1.ToOADate())
				prs.xmlSrch.AddMoreAttribute("d2", st2.ToOADate())
			End If
			
			strTmp = Format(st1, "MM/dd/yyyy")
			' The "/" in a format string stands for the culture's date separator, so a result
			' written with dots is turned back into slashes.
			strTmp = Replace(strTmp, ".", "/")
			' A blank second date comes back as 1 Jan 0001, whose ToOADate is 0. So only a filled
			' second date produces the >= and <= pair joined by and.
			If st2.ToOADate <> 0 Then
				prs.xmlSrch.AddVal(strTmp, 0, xmlSearch.compareType.xsGreaterEqual)
				prs.xmlSrch.AddOp("and", 0)
				strTmp = Format(st2, "MM/dd/yyyy")
				strTmp = Replace(strTmp, ".", "/")
				prs.xmlSrch.AddVal(strTmp, 0, xmlSearch.compareType.xsLowerEqual)
			Else
				prs.xmlSrch.AddVal(strTmp, 0, cmpTyp)
			End If
			prs.xmlSrch.CloseCol()
			prs.xmlSrch.CloseBrk()
			rs.Close()
		End If
		
		db.Close()
	End Sub
	
    Private Function MakeDate(ByVal y As String, ByVal m As String, ByVal d As String)
		If y.Length = 0 AndAlso m.Length = 0 AndAlso d.Length = 0 Then
			Return New Date(1, 1, 1)
		End If
		
		' Pads each part with zeros to a fixed width, so "2001", "3" and "5" become "20010305".
		If y.Length < 4 Then
			y = StrDup(4 - y.Length, "0") & y
		End If
		
		If m.Length < 2 Then
			m = StrDup(2 - m.Length, "0") & m
		End If
		
		If d.Length < 2 Then
			d = StrDup(2 - d.Length, "0") & d
		End If
		
		Return YearMonthDateToDate(y & m & d)
	End Function
	
	Public Function YearMonthDateToDate(ByVal ymd As String) As Date
		On Error GoTo ErrHandler
		' A part that CInt cannot read jumps to ErrHandler, which returns 1 Jan 0001 just as for
		' an empty date. DateSerial rolls a month or day that overflows into the next period, so
		' month 13 of 2001 becomes January 2002.
		Return DateSerial(CInt(Mid(ymd, 1, 4)), CInt(Mid(ymd, 5, 2)), CInt(Mid(ymd, 7, 2)))
ErrHandler: 
		YearMonthDateToDate = New Date(1, 1, 1)
	End Function
End Class
