Imports IxsaLix.Data.Database
''' <summary>
''' Converts the SrchFld13 rows of the current search into one "addFld" bracket, in which each
''' non-empty row becomes a sub-bracket matching the AddFld text and the AddFldNo field number,
''' joined to the others by "or".
''' </summary>
Public Class CMAdditionalField
    Inherits cSearchConverter.ConditionMaker

    Public Sub New()

    End Sub
    Public Overrides Sub CreateXML(ByRef prs As cSearchConverter.Common.Parse, ByVal pos As Long)
        Dim con As Connector = New Connector
        Dim txt As String = ""
        Dim fldNo As Long = 0
        Dim fldCount As Long = 0
        Dim cmp As xmlSearch.compareType, rcsMerk As RecordSet

        If con.Connect(dbPath) Then
            rcsMerk = con.GetRecordSet("select * from SrchFld13 where idx = " & srchId.ToString)
            If Not rcsMerk Is Nothing Then
                ' Only the first row is read here, so that SetOperator gets a current row; Reset
                ' then rewinds, so the loop below visits every row again, including this first
                ' one.
                rcsMerk.ReadNext()
                SetOperator(rcsMerk)
                prs.xmlSrch.AddBrk(pos, "addFld")
                rcsMerk.Reset()
                While rcsMerk.ReadNext
                    ' A nonzero OptLke makes the text a like comparison, otherwise an equality;
                    ' the field number is always compared for equality.
                    If rcsMerk.ValNum("OptLke") <> 0 Then
                        cmp = xmlSearch.compareType.xsLike
                    Else
                        cmp = xmlSearch.compareType.xsEqual
                    End If
                    txt = rcsMerk.ValStr("txt")
                    fldNo = rcsMerk.ValNum("fldNo")
                    ' Rows with empty txt are skipped and not counted, so "or" only goes between
                    ' emitted pairs: rows "a", "", "b" give (AddFld a and AddFldNo n) or (AddFld b
                    ' and AddFldNo m).
                    If txt.Length > 0 Then
                        fldCount += 1
                        If fldCount > 1 Then
                            prs.xmlSrch.AddOp("or", 0)
                        End If
                        prs.xmlSrch.AddBrk(0)
                        prs.xmlSrch.AddCol("AddFld", 0, cmp)
                        prs.xmlSrch.AddVal(txt.Trim, 0, cmp)
                        prs.xmlSrch.CloseCol()
                        prs.xmlSrch.AddOp("and", 0)
                        prs.xmlSrch.AddCol("AddFldNo", 0, xmlSearch.compareType.xsEqual)
                        prs.xmlSrch.AddVal(fldNo.ToString, 0, xmlSearch.compareType.xsEqual)
                        prs.xmlSrch.CloseCol()
                        prs.xmlSrch.CloseBrk()
                    End If
                End While
                ' Closes the "addFld" bracket opened before the loop; it is still written when no
                ' row had text, leaving it empty.
                prs.xmlSrch.CloseBrk()
                rcsMerk.Close()
            End If
            con.Close()
        End If
    End Sub
End Class
