Imports IxsaLix.Data.Database
''' <summary>
''' Builds the "inv" bracket from the inventor rows of the search, as an "in" column carrying the
''' inventor ids and an id-to-name list.
''' </summary>
Public Class CMInventor
    Inherits cSearchConverter.ConditionMaker

    Public Sub New()

    End Sub
    Public Overrides Sub CreateXML(ByRef prs As cSearchConverter.Common.Parse, ByVal pos As Long)
        Dim con As Connector = New Connector
        Dim invIds As New System.Text.StringBuilder
        Dim names As New System.Text.StringBuilder
        If con.Connect(dbPath) Then
            ' The join repeats the SrchFld3 header fields on every SrchFld3_1 row, so the first
            ' row can feed SetOperator.
            Dim recSet As RecordSet = con.GetRecordSet("select * from SrchFld3_1 s1, SrchFld3 s2 where s1.idx = s2.idx and s1.idx = " & srchId.ToString)
            If Not recSet Is Nothing Then
                recSet.ReadNext()
                SetOperator(recSet)
                ' Rewinds after the first read, so the loop also collects that first row.
                recSet.Reset()
                While recSet.ReadNext
                    invIds.Append("," & recSet.ValStr("invidx"))
                    ' Names use the same "id#name##" form as the applicant list: they are
                    ' entity-converted, and "#" is replaced so that only separators contain it.
                    names.Append(recSet.ValStr("invidx") & "#" & IxsaLix.Data.XML.EntityConverter.Convert(recSet.ValStr("invtxt")).Replace("#", "&$35;") & "##")
                End While
                Dim invIdStr As String = invIds.ToString
                Dim nStr As String = names.ToString
                If invIdStr.Length > 0 Then
                    invIdStr = invIdStr.Substring(1)
                End If
                ' The bracket and column are written even when the loop found no rows, leaving
                ' both lists empty.
                prs.xmlSrch.AddBrk(pos, "inv")
                prs.xmlSrch.AddCol("invlst", 0, xmlSearch.compareType.xsIn)
                prs.xmlSrch.AddMoreAttribute("invlst", invIdStr)
                prs.xmlSrch.AddMoreAttribute("invnamelst", nStr)
                prs.xmlSrch.CloseCol()
                prs.xmlSrch.CloseBrk()
                recSet.Close()
            End If
            con.Close()
        End If
    End Sub
End Class
