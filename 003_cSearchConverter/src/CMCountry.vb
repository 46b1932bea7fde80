Imports IxsaLix.Data.Database
Imports INavOptions
Public Class CMCountry
    Inherits cSearchConverter.ConditionMaker

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Turns the ";"-separated country codes of the SrchFld6 row into a "cc" bracket whose "in"
    ''' column carries the matching country ids in its cclst attribute.
    ''' </summary>
    Public Overrides Sub CreateXML(ByRef prs As cSearchConverter.Common.Parse, ByVal pos As Long)
        Dim con As Connector = New Connector
        Dim txt As String = "", rcsMerk As RecordSet
        Dim cntArr() As String
        If con.Connect(dbPath) Then
            rcsMerk = con.GetRecordSet("select * from SrchFld6 where idx = " & srchId.ToString)
            If Not rcsMerk Is Nothing Then
                rcsMerk.ReadNext()
                SetOperator(rcsMerk)
                txt = rcsMerk.ValStr("txt")
                cntArr = txt.Split(";")
                prs.xmlSrch.AddBrk(pos, "cc")
                ' The column gets no val child; the ids are passed only through the cclst
                ' attribute.
                prs.xmlSrch.AddCol("cc", 0, xmlSearch.compareType.xsIn)
                prs.xmlSrch.AddMoreAttribute("cclst", MakeIdListFromCCList(txt))
                prs.xmlSrch.CloseCol()
                prs.xmlSrch.CloseBrk()
                rcsMerk.Close()
            End If
            con.Close()
        End If
    End Sub
    ''' <summary>
    ''' Each ";" part is trimmed, upper-cased, quote-doubled and quoted, then looked up in
    ''' CountryCode of the constants database. "de; fr" becomes the list " 'DE', 'FR'", and two
    ''' matches give a result like " 12, 34", keeping the leading space.
    ''' </summary>
    Private Function MakeIdListFromCCList(ByVal inCCStr As String)
        Dim retStr As String = "", cnt() As String
        Dim list As String = "", ccCon As Connector = New Connector
        ' Split always yields at least one element, so an empty input still produces the list "
        ' ''" and runs the query.
        cnt = inCCStr.Split(";")
        Dim val As String, rcs As RecordSet
        For Each val In cnt
            list &= ", '" & val.Trim.ToUpper.Replace("'", "''") & "'"
        Next
        If list.Length > 0 Then
            list = list.Substring(1)
            If ccCon.Connect(ExtendedInterface.Default.ConstDbPath, True) Then
                rcs = ccCon.GetRecordSet("Select ccid from CountryCode where cc in (" & list & ")")
                While rcs.ReadNext
                    retStr &= ", " & rcs.ValStr("ccid")
                End While
                ' Stripping only the first character removes the comma of ", " but keeps the space
                ' after it; no match or a failed connection returns "".
                If retStr.Length > 0 Then retStr = retStr.Substring(1)
                rcs.Close()
                ccCon.Close()
            End If
        End If
        Return retStr
    End Function
End Class
