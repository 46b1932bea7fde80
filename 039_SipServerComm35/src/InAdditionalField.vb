' Client-side access to server-managed additional fields: creating, renaming and removing field
' definitions, reading and setting per-document or per-member values, and querying distinct
' values, searches and CSV output. Each public call builds a one-row "info" request with the XML
' Manager, whose numeric "action" value selects the server operation, and sends it through the
' wrapped SimpleInterface under ServerObject.Type.InAddFldNew. Responses are parsed from named
' tables ("Info", "FieldList", "FieldValues", "FieldDistinctVal") into AdditionalFieldList, a
' dictionary keyed by field id, and AdditionalFieldDataList, a plain list of values. The request
' builders and parsers hold no state beyond the interface passed to the constructor.
#Region "Imports"
Imports IxsaLix.Types
Imports IxsaLix.Data.XML
#End Region

Public Class InAdditionalField

#Region "Members"
    ''' <summary>
    ''' Every server round trip goes through this interface; it is set only by the constructor.
    ''' </summary>
    Private meSimpleItf As SimpleInterface = Nothing
#End Region

#Region "Construction"
    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        Me.meSimpleItf = inSimpleItf
    End Sub
#End Region

#Region "Properties"
#End Region

#Region "PublicFunctions"
    ''' <summary>
    ''' Returns 0, the Long default, when the response is invalid or has no "Info" table; when
    ''' several rows come back, the last NEWID wins.
    ''' </summary>
    Public Function AddNewField(ByVal usrId As Long, ByVal fldNme As String) As Long
        Dim newId As Long
        Dim sMsg As String = Me.CreateAddNewFieldXML(usrId, fldNme)
        Dim resp As String = Me.meSimpleItf.GetServerResponse(ServerObject.Type.InAddFldNew, sMsg)
        Dim x As New Manager(resp)
        If x.IsValid AndAlso _
            x.SetTable("Info") Then
            While x.EOF = False
                newId = x.ValNum("NEWID")
                x.MoveNext()
            End While

        End If
        Return newId
    End Function

    ''' <summary>
    ''' The server response is read but not inspected, so a failed rename is not reported to the
    ''' caller.
    ''' </summary>
    Public Sub RenameField(ByVal usrid As Long, ByVal fieldId As Long, ByVal newNme As String)
        Dim sMsg As String = Me.CreateRenameFieldXML(usrid, fieldId, newNme)
        Dim resp As String = Me.meSimpleItf.GetServerResponse(ServerObject.Type.InAddFldNew, sMsg)

    End Sub

    ''' <summary>
    ''' As with RenameField, the response is discarded and no outcome is returned.
    ''' </summary>
    Public Sub RemoveField(ByVal usrId As Long, ByVal fieldId As Long)
        Dim sMsg As String = Me.CreateRemoveFieldXML(usrId, fieldId)
        Dim resp As String = Me.meSimpleItf.GetServerResponse(ServerObject.Type.InAddFldNew, sMsg)
    End Sub

    Public Function GetFieldList(ByVal usrId As Long) As AdditionalFieldList
        Dim sMsg As String = Me.CreateGetFieldXML(usrId)
        Dim sResp As String = Me.meSimpleItf.GetServerResponse(ServerObject.Type.InAddFldNew, sMsg)
        Return Me.CreateFieldList(sResp)
    End Function

    ''' <summary>
    ''' isMemId is treated as a flag: CBool maps 0 to False (ids are document ids) and any other
    ''' value to True (ids are member ids). The field list parsed by the other overload is written
    ''' into a temporary here and dropped.
    ''' </summary>
    Public Function GetFieldData(ByVal usrId As Long, _
                                 ByVal idLst() As Long, _
                                 ByVal isMemId As Long) _
                                 As AdditionalFieldDataList

        Return Me.GetFieldData(usrId, idLst, isMemId, New AdditionalFieldList)
    End Function

    Public Function GetFieldData(ByVal usrId As Long, _
                                 ByVal idLst() As Long, _
                                 ByVal isMemId As Long, _
                                 ByRef outFldLst As AdditionalFieldList) _
                                 As AdditionalFieldDataList

        ' One request returns both the field definitions and the values, so the same response
        ' string is parsed twice below.
        Dim sMsg As String = Me.CreateGetFieldDataXML(usrId, idLst, CBool(isMemId))
        Dim sResp As String = Me.meSimpleItf.GetServerResponse(ServerObject.Type.InAddFldNew, sMsg)
        ' Fills the caller's ByRef list from the "FieldList" table; the values themselves come
        ' from "FieldValues".
        outFldLst = Me.CreateFieldList(sResp)
        Return Me.CreateFiledDataList(sResp)
    End Function

    Public Function CreateFieldList(ByVal inXML As String) As AdditionalFieldList
        Return Me.CreateFieldList(New Manager(inXML))
    End Function

    Public Function CreateFieldList(ByVal x As Manager) As AdditionalFieldList
        Dim ret As New AdditionalFieldList
        ' SetTable is called only when the XML is valid, and an empty list is returned if either
        ' check fails.
        If x.IsValid AndAlso _
            x.SetTable("FieldList") Then
            While x.EOF = False
                Dim fld As New AdditionalField(x.ValNum("id"), x.ValStr("name"))
                ' When the server repeats a field id, the first row is kept and later duplicates
                ' are skipped instead of letting Add throw.
                If Not ret.ContainsKey(fld.Id) Then
                    ret.Add(fld.Id, fld)
                End If
                x.MoveNext()
            End While
        End If

        Return ret
    End Function

    Public Function CreateFiledDataList(ByVal inXML As String) As AdditionalFieldDataList
        Return Me.CreateFiledDataList(New Manager(inXML))
    End Function

    Public Function CreateFiledDataList(ByVal x As Manager) As AdditionalFieldDataList
        Dim ret As New AdditionalFieldDataList
        If x.IsValid AndAlso _
            x.SetTable("FieldValues") Then
            While x.EOF = False
                AddFieldDataToList(ret, x)
                x.MoveNext()
            End While
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Reads only the Manager's current row; advancing the cursor is the caller's job, as
    ''' CreateFiledDataList does with MoveNext.
    ''' </summary>
    Public Shared Sub AddFieldDataToList(ByVal lst As AdditionalFieldDataList, ByVal x As Manager)
        Dim usr As New User(x.ValNum("lModUserId"), x.ValStr("lModUserName"))
        Dim d As New AdditionalFieldData(x.ValNum("id"), _
                                                           x.ValStr("value"), _
                                                           x.ValNum("docId"), _
                                                           x.ValNum("memId"), _
                                                           usr, _
                                                           x.ValDate("lModTime"))
        lst.Add(d)
    End Sub

    Public Function SetFieldValue(ByVal usrId As Long, ByVal docId As Long, ByVal fieldId As Long, _
            ByVal fieldVal As String, ByRef retMsg As String) As Boolean
        Dim inXml As String = ""
        Dim ret As Boolean
        ' ExecuteProcess reports success as its return value and puts the server response in
        ' inXml. On failure that response becomes retMsg; on success retMsg keeps whatever the
        ' caller passed in.
        If Me.meSimpleItf.ExecuteProcess(ServerObject.Type.InAddFldNew, _
                        CreateSetFieldXML(usrId, docId, fieldId, fieldVal), inXml) Then
            ret = True
        Else
            ret = False
            retMsg = inXml
        End If
        Return ret
    End Function

    Public Function ExecuteAddFldSearch(ByVal xmlCond As String, ByVal usrId As Long) As String
        Dim sMsg As String = Me.GetAddFldSrchXml(xmlCond, usrId)
        Return Me.meSimpleItf.GetServerResponse(ServerObject.Type.InAddFldNew, sMsg)
    End Function

    Public Function AppendAddFldToCSV(ByVal csvStr As String, ByVal sep As String, ByVal usrId As Long) As String
        Dim sMsg As String = Me.GetAppendAddFldToCSVXML(csvStr, sep, usrId)
        Return Me.meSimpleItf.GetServerResponse(ServerObject.Type.InAddFldNew, sMsg)
    End Function

    Public Sub DeleteDistinctVal(ByVal fldId As Long, ByVal fldVal As String)
        ' The outcome is ignored and the response goes into a literal "", so nothing reaches the
        ' caller.
        Me.meSimpleItf.ExecuteProcess(ServerObject.Type.InAddFldNew, _
            Me.GetDeleteDistinctValXML(fldId, fldVal), "")
    End Sub

    Public Function GetFldDistinctVal(ByVal usrId As Long) As Generic.Dictionary(Of Long, Generic.List(Of String))
        Dim sResp As String = Me.meSimpleItf.GetServerResponse(ServerObject.Type.InAddFldNew, Me.GetFldDistinctValXml(usrId))
        Dim m As New Manager(sResp)
        Dim ret As New Generic.Dictionary(Of Long, Generic.List(Of String))
        ' Groups values by field id, e.g. rows (7,"a"), (7,"b"), (9,"c") give {7: ["a","b"], 9:
        ' ["c"]}. Within a field, values keep server order and repeats are not removed.
        If m.IsValid() AndAlso _
            m.SetTable("FieldDistinctVal") Then
            While m.EOF = False
                If Not ret.ContainsKey(m.ValNum("fldId")) Then
                    ret.Add(m.ValNum("fldId"), New Generic.List(Of String))
                End If
                ret.Item(m.ValNum("fldId")).Add(m.ValStr("val"))
                m.MoveNext()
            End While
        End If

        Return ret
    End Function
#End Region

#Region "PrivateFunctions"
    ''' <summary>
    ''' Every builder follows the same order: declare the table, declare all fields, call AddNew,
    ''' then assign values so they land in that new row.
    ''' </summary>
    Private Function CreateAddNewFieldXML(ByVal usrId As Long, ByVal fldNme As String) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("fieldName")
        x.AddField("usrid")
        x.AddField("action")
        x.AddNew()
        x.ValStr("fieldName") = fldNme
        x.ValNum("usrid") = usrId
        ' Action 2 selects field creation; each builder below uses its own fixed action number.
        x.ValNum("action") = 2
        Return x.Source
    End Function

    Private Function CreateRenameFieldXML(ByVal usrId As Long, ByVal fieldId As Long, ByVal fldNme As String) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("fieldName")
        x.AddField("usrid")
        x.AddField("action")
        x.AddField("fieldId")
        x.AddNew()
        x.ValStr("fieldName") = fldNme
        x.ValNum("usrid") = usrId
        x.ValNum("fieldId") = fieldId
        x.ValNum("action") = 5
        Return x.Source
    End Function

    Private Function CreateRemoveFieldXML(ByVal usrId As Long, ByVal fieldId As Long) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddField("fieldId")
        x.AddNew()
        x.ValNum("usrid") = usrId
        x.ValNum("fieldId") = fieldId
        x.ValNum("action") = 4
        Return x.Source
    End Function

    Private Function GetDeleteDistinctValXML(ByVal fldId As Long, ByVal fldVal As String) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("fieldId")
        x.AddField("fieldVal")
        x.AddField("action")
        x.AddNew()
        x.ValNum("fieldId") = fldId
        x.ValStr("fieldVal") = fldVal
        x.ValNum("action") = 20
        Return x.Source
    End Function

    Private Function GetAppendAddFldToCSVXML(ByVal csvStr As String, ByVal sep As String, ByVal usrId As Long) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddField("csv")
        x.AddField("sep")
        x.AddNew()
        x.ValNum("usrid") = usrId
        x.ValNum("action") = 19
        x.ValStr("csv") = csvStr
        x.ValStr("sep") = sep
        Return x.Source
    End Function

    Private Function GetFldDistinctValXml(ByVal usrId As Long) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddNew()
        ' The Long user id is assigned through ValStr and converted to text implicitly, unlike the
        ' ValNum used by most other builders.
        x.ValStr("usrid") = usrId
        x.ValNum("action") = 18
        Return x.Source
    End Function

    Private Function GetAddFldSrchXml(ByVal xmlCond As String, ByVal usrId As Long) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("cond")
        x.AddField("action")
        x.AddNew()
        x.ValStr("usrid") = usrId
        x.ValStr("cond") = xmlCond
        x.ValNum("action") = 100
        Return x.Source
    End Function

    ''' <summary>
    ''' Shared so callers can build a set-value request without an instance. All values, including
    ''' the action "3", go through ValStr with implicit Long-to-string conversion.
    ''' </summary>
    Public Shared Function CreateSetFieldXML(ByVal usrId As Long, _
                                             ByVal docid As Long, _
                                             ByVal fieldId As Long, _
                                             ByVal fieldVal As String) _
                                                As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("usrId")
        x.AddField("action")
        x.AddField("docId")
        x.AddField("fieldId")
        x.AddField("fieldVal")
        x.AddNew()
        x.ValStr("usrId") = usrId
        x.ValStr("action") = "3"
        x.ValStr("docId") = docid
        x.ValStr("fieldId") = fieldId
        x.ValStr("fieldVal") = fieldVal
        Return x.Source
    End Function

    Private Function CreateGetFieldXML(ByVal usrId As Long) As String
        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddNew()
        x.ValNum("usrid") = usrId
        x.ValNum("action") = 17
        Return x.Source
    End Function

    Public Function CreateGetFieldDataXML(ByVal usrId As Long, _
                                          ByVal idLst() As Long, _
                                          ByVal isMemId As Boolean) _
                                             As String
        ' Produces two tables: a single "info" row carrying user and action 1, followed by
        ' "memlst"/"memid" or "doclst"/"docid" depending on isMemId.
        Dim x As New Manager()
        Dim listNme As String = ""
        Dim idNme As String = ""
        If isMemId Then
            listNme = "memlst"
            idNme = "memid"
        Else
            listNme = "doclst"
            idNme = "docid"
        End If
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddNew()
        x.ValNum("usrid") = usrId
        x.ValNum("action") = 1
        x.AddTable(listNme)
        x.AddField(idNme)
        ' One row per id, in array order; an empty idLst leaves the list table with no rows.
        For Each l As Long In idLst
            x.AddNew()
            x.ValNum(idNme) = l
        Next

        Return x.Source
    End Function
#End Region

#Region "ePnctHandler"

#End Region

End Class 'InAdditionalField

''' <summary>
''' Field definitions keyed by field id, as filled by CreateFieldList.
''' </summary>
Public Class AdditionalFieldList
    Inherits Generic.Dictionary(Of Long, AdditionalField)

    ''' <summary>
    ''' Names come out in the dictionary's enumeration order, not sorted.
    ''' </summary>
    Public Function ToStringArray() As String()
        Dim ret As New List(Of String)

        For Each f As AdditionalField In Me.Values
            ret.Add(f.Name)
        Next

        Return ret.ToArray
    End Function

End Class 'AdditionalFieldList

Public Class AdditionalFieldDataList
    Inherits Generic.List(Of AdditionalFieldData)

    ''' <summary>
    ''' Removes only the first value whose FldId matches. Returning right after Remove means the For
    ''' Each never continues over the modified list.
    ''' </summary>
    Public Sub RemoveByFldId(ByVal fldId As Long)
        For Each f As AdditionalFieldData In Me
            If f.FldId = fldId Then
                Me.Remove(f)
                Return
            End If
        Next
    End Sub

End Class 'AdditionalFieldDataList

''' <summary>
''' Plain holder for one field definition, defaulting to id 0 and an empty name until the
''' constructor sets both.
''' </summary>
Public Class AdditionalField
    Public Id As Long = 0
    Public Name As String = ""
    Public Sub New(ByVal inId As Long, ByVal inName As String)
        Me.Id = inId
        Me.Name = inName
    End Sub
End Class 'AdditionalField
