Imports IxsaLix.Data
Imports IxsaLix.Data.XML
Imports IxsaLix.Types

''' <summary>
''' interconnect with in-additional fields
''' </summary>
''' <remarks></remarks>
Public Class InAdditionalField


    ''' <summary>
    ''' Gives back NEWID from the last row of the Info table. It stays 0 when the response is
    ''' invalid or has no rows.
    ''' </summary>
    Public Function AddNewField(usrId As Int64, fldNme As String) As Int64

        Dim fieldId As Int64
        Dim xmlstr As String = CreateAddNewFieldXML(usrId, fldNme)
        Dim resXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, xmlstr)
        Dim x As New Manager(resXml)
        If x.IsValid AndAlso x.SetTable("Info") Then
            While Not x.EOF
                fieldId = x.ValNum("NEWID")
                x.MoveNext()
            End While
        End If
        Return fieldId

    End Function

    Public Sub RenameField(usrid As Int64, fieldId As Int64, newNme As String)

        Dim xmlstr As String = CreateRenameFieldXML(usrid, fieldId, newNme)
        Dim resXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, xmlstr)

    End Sub

    ''' <summary>
    ''' removes field from usr
    ''' </summary>
    ''' <param name="fieldId"></param>
    ''' <remarks></remarks>
    Public Sub RemoveField(usrId As Int64, fieldId As Int64)

        Dim xmlstr As String = CreateRemoveFieldXML(usrId, fieldId)
        Dim resXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, xmlstr)

    End Sub

    ''' <summary>
    ''' gets field-list
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetFieldList(usrId As Int64) As AdditionalFieldList

        Dim xmlstr As String = CreateGetFieldXML(usrId)
        Dim resXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, xmlstr)
        Return CreateFieldList(resXml)

    End Function

    ''' <summary>
    ''' gets the value for a field for a document or a customer-document
    ''' </summary>
    ''' <param name="usrId"></param>
    ''' <param name="idLst"></param>
    ''' <param name="isMemId">whether this is a memId, o.w. docid</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFieldData(usrId As Int64, idLst() As Int64, isMemId As Int64) As AdditionalFieldDataList
        ' Same request as the overload below. The field list from the response is thrown away.
        Return GetFieldData(usrId, idLst, isMemId, New AdditionalFieldList)
    End Function
    ''' <summary>
    ''' One response carries both the FieldList and the FieldValues tables. outFldLst is
    ''' replaced by a new list, not merged.
    ''' </summary>
    Public Function GetFieldData(usrId As Int64, idLst() As Int64, isMemId As Int64, ByRef outFldLst As AdditionalFieldList) As AdditionalFieldDataList

        ' Any nonzero isMemId makes the ids be sent as memIds. Zero sends them as docids.
        Dim xmlstr As String = CreateGetFieldDataXML(usrId, idLst, isMemId <> 0)
        Dim resXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, xmlstr)
        outFldLst = CreateFieldList(resXml)
        Return CreateFiledDataList(resXml)

    End Function

    ''' <summary>
    ''' creates field-list from xml
    ''' </summary>
    ''' <param name="inXML"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateFieldList(inXML As String) As AdditionalFieldList

        Return CreateFieldList(New Manager(inXML))

    End Function

    Public Shared Function CreateFieldList(x As Manager) As AdditionalFieldList

        Dim fldLst As New AdditionalFieldList
        ' If an id repeats, the first name is kept and later rows are skipped.
        If x.IsValid AndAlso x.SetTable("FieldList") Then
            While Not x.EOF
                Dim fldInfo As New AdditionalField(x.ValNum("id"), x.ValStr("name"))
                If Not fldLst.ContainsKey(fldInfo.Id) Then
                    fldLst.Add(fldInfo.Id, fldInfo)
                End If
                x.MoveNext()
            End While
        End If
        Return fldLst

    End Function

    ''' <summary>
    ''' creates field-data-list from xml
    ''' </summary>
    ''' <param name="inXML"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateFiledDataList(inXML As String) As AdditionalFieldDataList

        Return CreateFiledDataList(New Manager(inXML))

    End Function

    Public Function CreateFiledDataList(x As Manager) As AdditionalFieldDataList

        Dim lst As New AdditionalFieldDataList
        ' An invalid response or one without FieldValues gives an empty list.
        If x.IsValid AndAlso x.SetTable("FieldValues") Then
            While Not x.EOF
                AddFieldDataToList(lst, x)
                x.MoveNext()
            End While
        End If
        Return lst

    End Function

    ''' <summary>
    ''' reads one record from the manager x
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Shared Sub AddFieldDataToList(lst As AdditionalFieldDataList, x As Manager)

        Dim modUsr As New IxsaLix.Types.User(x.ValNum("lModUserId"), x.ValStr("lModUserName"))
        Dim fldData As New AdditionalFieldData(x.ValNum("id"), x.ValStr("value"), x.ValNum("docId"), x.ValNum("memId"), modUsr, x.ValDate("lModTime"))
        lst.Add(fldData)

    End Sub

    ''' <summary>
    ''' sets the value for a field for a document or customer-document
    ''' </summary>
    ''' <returns>whether the server processed the request</returns>
    ''' <remarks></remarks>
    Public Function SetFieldValue(usrId As Int64, docId As Int64, fieldId As Int64, fieldVal As String, ByRef retMsg As String) As Boolean

        Dim resStr As String = ""
        ' True only when ExecuteProcess reports success. retMsg is set only on failure, to the
        ' response text, and is left unchanged otherwise.
        If SimpleInterface.ExecuteProcess(ServerObject.Type.InAddFldNew, CreateSetFieldXML(usrId, docId, fieldId, fieldVal), resStr) Then
            Return True
        End If
        retMsg = resStr
        Return False

    End Function

    ''' <summary>
    ''' executes search of additional fields
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteAddFldSearch(xmlCond As String, usrId As Int64) As String

        Return SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, GetAddFldSrchXml(xmlCond, usrId))

    End Function

    Public Function AppendAddFldToCSV(csvStr As String, sep As String, usrId As Int64) As String

        Return SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, GetAppendAddFldToCSVXML(csvStr, sep, usrId))

    End Function

    ''' <summary>
    ''' deletes the distinct value for a field
    ''' </summary>
    ''' <param name="fldId"></param>
    ''' <param name="fldVal"></param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteDistinctVal(fldId As Int64, fldVal As String)

        Dim serverObjType As Integer = ServerObject.Type.InAddFldNew
        Dim srvXml As String = GetDeleteDistinctValXML(fldId, fldVal)
        Dim resStr As String = ""

        SimpleInterface.ExecuteProcess(serverObjType, srvXml, resStr)

    End Sub

    Public Shared Function GetFldDistinctVal(usrId As Int64) As Dictionary(Of Int64, List(Of String))

        Dim resStr As String = SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, GetFldDistinctValXml(usrId))
        Dim x As New Manager(resStr)
        Dim dict As New Dictionary(Of Int64, List(Of String))
        If x.IsValid AndAlso x.SetTable("FieldDistinctVal") Then
            While Not x.EOF
                ' Groups values by fldId. Row order is kept within each list and repeated
                ' values are not removed.
                If Not dict.ContainsKey(x.ValNum("fldId")) Then
                    dict.Add(x.ValNum("fldId"), New List(Of String))
                End If
                dict(x.ValNum("fldId")).Add(x.ValStr("val"))
                x.MoveNext()
            End While
        End If
        Return dict

    End Function

    ''' <summary>
    ''' creates xml for add new field
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateAddNewFieldXML(usrId As Int64, fldNme As String) As String

        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("fieldName")
        x.AddField("usrid")
        x.AddField("action")
        x.AddNew()
        x.ValStr("fieldName") = fldNme
        x.ValNum("usrid") = usrId
        ' Each request names its operation by this action number. In this class 1 reads
        ' values, 2 adds, 3 sets a value, 4 removes, 5 renames, 17 lists fields, 18 lists
        ' distinct values, 19 appends to CSV, 20 deletes a distinct value and 100 searches.
        x.ValNum("action") = 2 'definiert in IN_ADDFLD.php
        Return x.Source

    End Function

    Private Function CreateRenameFieldXML(usrId As Int64, fieldId As Int64, fldNme As String) As String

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
        x.ValNum("action") = 5 'definiert in IN_ADDFLD.php
        Return x.Source

    End Function

    ''' <summary>
    ''' creates xml for remove field
    ''' </summary>
    ''' <param name="fieldId"></param>
    ''' <remarks></remarks>
    Private Function CreateRemoveFieldXML(usrId As Int64, fieldId As Int64) As String

        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddField("fieldId")
        x.AddNew()
        x.ValNum("usrid") = usrId
        x.ValNum("fieldId") = fieldId
        x.ValNum("action") = 4 'definiert in IN_ADDFLD.php
        Return x.Source

    End Function

    Private Shared Function GetDeleteDistinctValXML(fldId As Int64, fldVal As String) As String

        Dim x As New Manager()
        x.AddTable("info")
        x.AddField("fieldId")
        x.AddField("fieldVal")
        x.AddField("action")
        x.AddNew()
        x.ValNum("fieldId") = fldId
        x.ValStr("fieldVal") = fldVal
        x.ValNum("action") = 20 'definiert in IN_ADDFLD.php
        Return x.Source

    End Function

    ''' <summary>
    ''' The whole CSV text and its separator are sent in one field. The server's response is
    ''' handed back unchanged by AppendAddFldToCSV.
    ''' </summary>
    Private Function GetAppendAddFldToCSVXML(csvStr As String, sep As String, usrId As Int64) As String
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

    Private Shared Function GetFldDistinctValXml(usrId As Int64) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddNew()
        x.ValStr("usrid") = usrId
        x.ValNum("action") = 18 'definiert in in_add_fld.php
        Return x.Source

    End Function

    Private Shared Function GetAddFldSrchXml(xmlCond As String, usrId As Int64) As String

        Dim x As New Manager
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("cond")
        x.AddField("action")
        x.AddNew()
        x.ValStr("usrid") = usrId
        x.ValStr("cond") = xmlCond
        x.ValNum("action") = 100 'definiert in in_add_fld.php
        Return x.Source

    End Function

    Public Shared Function CreateSetFieldXML(usrId As Int64, docid As Int64, fieldId As Int64, fieldVal As String) As String

        Dim x As New Manager()
        'first table:
        x.AddTable("info")
        x.AddField("usrId")
        x.AddField("action")
        x.AddField("docId")
        x.AddField("fieldId")
        x.AddField("fieldVal")
        x.AddNew()
        x.ValStr("usrId") = usrId
        ' The action is written as a string here, unlike the numeric ValNum used in the other
        ' builders.
        x.ValStr("action") = "3" 'actions are defined in in_addfld.php
        x.ValStr("docId") = docid
        x.ValStr("fieldId") = fieldId
        x.ValStr("fieldVal") = fieldVal
        Return x.Source

    End Function

    ''' <summary>
    ''' creates xml to get list of field
    ''' </summary>
    ''' <param name="usrId"></param>
    ''' <remarks></remarks>
    Private Shared Function CreateGetFieldXML(usrId As Int64) As String

        Dim x As New Manager()
        'first table:
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddNew()
        x.ValNum("usrid") = usrId
        x.ValNum("action") = 17 'definiert in in_add_fld.php

        Return x.Source

    End Function

    ''' <summary>
    ''' creates xml to retreive field-values of given documents or customer-docs
    ''' </summary>
    ''' <param name="idLst">list of documents or customer-docs</param>
    ''' <param name="isMemId">whether this is a memId, o.w. docid</param>
    ''' <remarks></remarks>
    Public Function CreateGetFieldDataXML(usrId As Int64, idLst() As Int64, isMemId As Boolean) As String

        Dim x As New Manager()
        Dim tName As String = ""
        Dim fName As String = ""
        ' isMemId chooses the second table: memlst with memid rows, or doclst with docid rows.
        If isMemId Then
            tName = "memlst"
            fName = "memid"
        Else
            tName = "doclst"
            fName = "docid"
        End If
        'first table:
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        x.AddNew()
        x.ValNum("usrid") = usrId
        x.ValNum("action") = 1 'definiert in in_add_fld.php

        'second table:
        x.AddTable(tName)
        x.AddField(fName)
        ' One row per id, e.g. docids {5, 9} give doclst with two rows. An empty idLst gives
        ' the second table with no rows.
        For Each fId As Int64 In idLst
            x.AddNew()
            x.ValNum(fName) = fId
        Next

        Return x.Source

    End Function

End Class

''' <summary>
''' list of addtional fields
''' </summary>
''' <remarks></remarks>
Public Class AdditionalFieldList
    Inherits Dictionary(Of Int64, AdditionalField)

    ''' <summary>
    ''' returns the names of the fields
    ''' </summary>
    Public Function ToStringArray() As String()

        ' Names come in the dictionary's enumeration order.
        Dim lst As New List(Of String)
        For Each fld As AdditionalField In Values
            lst.Add(fld.Name)
        Next
        Return lst.ToArray

    End Function

End Class

''' <summary>
''' list of addtional fields values
''' </summary>
''' <remarks></remarks>
Public Class AdditionalFieldDataList
    Inherits List(Of AdditionalFieldData)

    ''' <summary>
    ''' removes the entry with the field id 'Id'
    ''' </summary>
    ''' <param name="fldId"></param>
    ''' <remarks></remarks>
    Public Sub RemoveByFldId(fldId As Int64)

        ' Only the first entry with a matching FldId is removed. Exit For is required because
        ' changing the list during For Each makes the next iteration throw
        ' InvalidOperationException.
        For Each fldData As AdditionalFieldData In Me
            If fldData.FldId = fldId Then
                Remove(fldData)
                Exit For
            End If
        Next

    End Sub

End Class

''' <summary>
''' additional field
''' </summary>
''' <remarks></remarks>
Public Class AdditionalField
    ''' <summary>
    ''' Id is the key under which AdditionalFieldList stores this field.
    ''' </summary>
    Public Id As Int64 = 0
    Public Name As String = ""

    Public Sub New(inId As Int64, inName As String)
        Id = inId
        Name = inName
    End Sub

End Class
