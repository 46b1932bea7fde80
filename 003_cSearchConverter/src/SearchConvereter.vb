' Converts a search stored in a database into an IxsaLix search object in two passes.
' CreateSearchObject reads the SrchIdx row and, through CreateFields and CreateSubSearches, builds
' a SearchObject tree that recurses into nested searches. CreateSIPSearchObject then walks that
' tree and has each field write its condition XML through its condition maker. It copies the
' results into Search.Object fields keyed by position.
Imports IxsaLix.Data.Database
Imports IxsaLix.Types
Imports IxsaLix.Exceptions

Imports IxsaLix.Diagnostics.ErrorReporting
Imports System.Xml

Public Class SearchConvereter
    Dim srchDb As Connector

    ''' <summary>
    ''' Also handed to each SearchField as dbPath, so the condition makers open their own
    ''' connections to the same database.
    ''' </summary>
    Dim cSearchPath As String = ""
    Dim dbOk As Boolean = False

    Sub New(ByVal inCSearchPath)
        cSearchPath = inCSearchPath
        srchDb = New Connector
        dbOk = srchDb.Connect(cSearchPath)
    End Sub

    ''' <summary>
    ''' A missing search or an error in either pass yields an empty Search.Object instead of an
    ''' exception; the error is reported and shown in a message box.
    ''' </summary>
    Public Function ConvertSearch(ByVal inSearchId As Long) As Search.Object
        Dim srchObj As SearchObject = Nothing
        Dim retVal As New Search.Object

        Try
            srchObj = CreateSearchObject(inSearchId)
        Catch ex As Exception
            ReportError(ex)
            MsgBox("Error: " & ex.Message)
        End Try

        Try
            If srchObj IsNot Nothing Then retVal = CreateSIPSearchObject(srchObj)
        Catch ex As Exception
            ReportError(ex)
            MsgBox("Error 2, Search-Id: " & inSearchId.ToString & " " & ex.Message)
        End Try
        Return retVal
    End Function

    Private Function CreateSIPSearchObject(ByVal inSrchObj As SearchObject) As Search.Object
        Dim prs As Common.Parse
        Dim retVal As New Search.Object
        Dim sFld, subFld As Search.Field
        Dim cnt As Long = 0

        retVal.id = inSrchObj.id
        retVal.type = inSrchObj.type
        retVal.name = inSrchObj.name
        retVal.crTme = inSrchObj.crTime
        retVal.lModTme = inSrchObj.crTime
        retVal.dateBehind = inSrchObj.dateBehind
        retVal.saveResultId = inSrchObj.saveResId
        retVal.appendResultId = inSrchObj.appendResId


        For Each srchFld As SearchField In inSrchObj.fields

            If inSrchObj Is Nothing Then GoTo nextSubFld
            ' Each field gets a fresh Parse rooted at a Cnd element, so its XML stays separate
            ' from the other fields.
            prs = New Common.Parse
            sFld = New Search.Field

            prs.CreateXmlEty("Cnd")
            ' Runs the field's condition maker, which also sets the operator that Op returns on
            ' the next lines, so this call must come first.
            srchFld.CreateXML(prs)
            sFld.pos = srchFld.pos
            sFld.op = srchFld.Op

            ' A nested field keeps the full XML and gets a sub-search object with one field per
            ' converted sub-search. These are numbered 1, 2, … in order and joined with or, and a
            ' sub-search that was not found is skipped without taking a number.
            If srchFld.Type = FieldType.nested Then
                sFld.xmlCond = prs.GetSource
                sFld.isSubSearch = True
                sFld.subSrchValType = Search.SubSearchValueType.sbSubSearch
                sFld.subSearchObj = New Search.Object

                If srchFld.subSearches.Count > 0 Then
                    cnt = 0
                    For Each subSrch As SearchObject In srchFld.subSearches
                        If subSrch Is Nothing Then
                            Continue For
                        End If
                        subFld = New Search.Field
                        cnt += 1
                        subFld.pos = cnt
                        subFld.op = "or"
                        subFld.isSubSearch = True
                        subFld.subSearchObj = New Search.Object
                        subFld.subSrchValType = Search.SubSearchValueType.sbSubSearch
                        subFld.subSearchObj = CreateSIPSearchObject(subSrch)
                        sFld.subSearchObj.fields.Add(subFld.pos, subFld)
                    Next
                End If
            Else
                ' Other fields store only the inner condition, taken out of the Parse output by
                ' GetFieldXML.
                sFld.xmlCond = GetFieldXML(prs.GetSource())
            End If
            retVal.fields.Add(sFld.pos, sFld)
nextSubFld:
        Next
        retVal.Pms = &H4
        Return retVal
    End Function

    Private Function GetFieldXML(ByVal inXML As String) As String
        Dim xmlDoc As New XmlDocument
        ' Clearing the resolver stops LoadXml from fetching external DTDs or entities.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.LoadXml(inXML)
        Return xmlDoc.FirstChild.FirstChild.InnerXml
    End Function

    Private Function CreateSearchObject(ByVal inSearchId As Long, Optional ByVal inSearchName As String = "") As SearchObject
        Dim srchRs As RecordSet
        Dim srchObj As SearchObject = Nothing

        ' A negative id is looked up by its absolute value, so -42 reads idx 42.
        If inSearchId < 0 Then inSearchId = 0 - inSearchId
        srchRs = srchDb.GetRecordSet("select * from SrchIdx where idx = " & inSearchId.ToString)
        If srchRs IsNot Nothing Then
            ' When the id matches nothing and a name was given, as for sub-searches, the search is
            ' looked up by name instead. Single quotes in the name are doubled for the SQL
            ' literal.
            If srchRs.HasRows = False AndAlso inSearchName.Trim.Length > 0 Then
                srchRs.Close()
                srchRs = srchDb.GetRecordSet("select * from SrchIdx where Name = '" & inSearchName.Replace("'", "''") & "'")
            End If

            If srchRs.HasRows Then
                srchRs.ReadNext()
                srchObj = New SearchObject
                srchObj.id = srchRs.ValNum("idx")
                srchObj.name = srchRs.ValStr("name")

                ' typ 0 maps to local and typ 1 to glob; any other value leaves type unset.
                If srchRs.ValNum("typ") = 0 Then
                    srchObj.type = SearchLocationType.local
                ElseIf srchRs.ValNum("typ") = 1 Then
                    srchObj.type = SearchLocationType.glob
                End If
                ' Any id above 999999, such as 1000000, becomes a server search, whatever typ
                ' says.
                If srchObj.id > 999999 Then
                    srchObj.type = SearchLocationType.server
                End If

                srchObj.crTime = srchRs.ValDate("crTme")
                srchObj.appendResId = srchRs.ValNum("appendResId")
                srchObj.saveResId = srchRs.ValNum("saveResId")
                srchObj.dateBehind = srchRs.ValBool("dateBehind")
                srchObj.fields = CreateFields(srchRs.ValNum("idx"))
            End If
        End If
        srchRs.Close()

        Return srchObj
    End Function

    ''' <summary>
    ''' Creates one SearchField per SrchType row of the search, in the order the rows come back;
    ''' setting Type chooses each field's condition maker.
    ''' </summary>
    Private Function CreateFields(ByVal inSearchId As Long) As ArrayList
        Dim retVal As New ArrayList
        Dim srchFldRs As RecordSet

        srchFldRs = srchDb.GetRecordSet("select * from SrchType where idx = " & inSearchId.ToString)
        If srchFldRs IsNot Nothing Then
            Do While srchFldRs.ReadNext
                Dim srchFld As New SearchField
                srchFld.pos = srchFldRs.ValNum("seq")
                srchFld.srchId = inSearchId
                srchFld.dbPath = cSearchPath
                srchFld.Type = srchFldRs.ValNum("type")
                ' Every field gets a list, empty unless the field is nested, so later code can
                ' read Count without a null check.
                srchFld.subSearches = New ArrayList

                If srchFld.Type = FieldType.nested Then
                    srchFld.subSearches = CreateSubSearches(inSearchId, srchFldRs.ValNum("seq"))
                End If

                retVal.Add(srchFld)
            Loop
        End If
        srchFldRs.Close()

        Return retVal
    End Function

    ''' <summary>
    ''' Each SrchFld14 row names a sub-search by SrchIdx and Srch, which is converted through
    ''' CreateSearchObject. A row that matches no search adds Nothing to the list.
    ''' </summary>
    Private Function CreateSubSearches(ByVal inSearchId As Long, ByVal inSeq As Long) As ArrayList
        Dim retVal As New ArrayList
        Dim srchNestRs As RecordSet

        srchNestRs = srchDb.GetRecordSet("select * from SrchFld14 where idx = " & inSearchId.ToString & " and seq = " & inSeq.ToString)
        If srchNestRs IsNot Nothing Then
            Do While srchNestRs.ReadNext
                retVal.Add(CreateSearchObject(srchNestRs.ValNum("SrchIdx"), srchNestRs.ValStr("Srch")))
            Loop
        End If
        srchNestRs.Close()

        Return retVal
    End Function


End Class
