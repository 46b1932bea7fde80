Imports IxsaLix.Data.Database
''' <summary>
''' Turns the SrchFld8 row into a "cmt" bracket holding a like search of its text, on either the
''' local or the global comment field.
''' </summary>
Public Class CMComment
    Inherits cSearchConverter.ConditionMaker

    Public Sub New()

    End Sub
    Public Overrides Sub CreateXML(ByRef prs As cSearchConverter.Common.Parse, ByVal pos As Long)
        Dim con As Connector = New Connector
        Dim field As String = "", rcsMerk As RecordSet
        If con.Connect(dbPath) Then
            rcsMerk = con.GetRecordSet("select * from SrchFld8 where idx = " & srchId.ToString)
            If Not rcsMerk Is Nothing Then
                rcsMerk.ReadNext()
                SetOperator(rcsMerk)
                prs.xmlSrch.AddBrk(pos, "cmt")
                ' A nonzero OptLcl searches the "cmt" column; any other value searches "netCmt".
                If rcsMerk.ValNum("OptLcl") <> 0 Then
                    field = "cmt"
                    'Lokal
                Else
                    field = "netCmt"
                    'Global
                End If
                ' The text is handed to the parser as an easy search, so its own words and
                ' operators are expanded inside the open bracket.
                prs.CreateSrchXml(rcsMerk.ValStr("txt"), field, Common.Parse.SearchType.srchEasy, xmlSearch.compareType.xsLike, True)
                prs.xmlSrch.CloseBrk()
                rcsMerk.Close()
            End If
            con.Close()
        End If
    End Sub
End Class
