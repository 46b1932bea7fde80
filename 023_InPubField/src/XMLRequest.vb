' Builds the XML request strings sent to the server for additional fields and URLs. Every shared
' function creates its own Manager, adds an "info" table, declares its fields, adds one row, fills
' in usrId and an action code, and returns the resulting Source. Each function uses a different
' action code, and that code is the only thing telling the server which operation is meant. Only
' GetFieldList adds a second table, "doclst". The class keeps no state, so calls can be made in
' any order.
Imports IxsaLix.Data.XML.Manager

''' <summary>
''' XML requests for the additional field item
''' </summary>
Public Class XMLRequest

    ''' <summary>
    ''' XML request for downloading all URLs information
    ''' </summary>
    ''' <param name="actDwnldDate">Downloaded date</param>
    Public Shared Function GetUrlList(ByVal usrId As Long, ByVal famId As Long, ByVal memId As Long, ByVal actDwnldDate As Date) As String
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        ' Every function in the class follows the same order: AddTable, then AddField for each
        ' column, then AddNew for the row, and only then the values, assigned by field name.
        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("famId")
        xmlMgr.AddField("memId")
        xmlMgr.AddField("actDwnldDate")
        xmlMgr.AddNew()
        ' usrId is a Long assigned to ValStr, so it goes through implicit conversion, while famId
        ' and memId are converted explicitly with ToString; both give the same decimal digits.
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "12"
        xmlMgr.ValStr("famId") = famId.ToString
        xmlMgr.ValStr("memId") = memId.ToString

        ' Any date whose year is 1600 is sent as the literal "0" instead of a date value. Any
        ' other date, such as 1899-01-01, is written as a real date through ValDate.
        If actDwnldDate.Year = 1600 Then
            xmlMgr.ValStr("actDwnldDate") = "0"
        Else
            xmlMgr.ValDate("actDwnldDate") = actDwnldDate
        End If


        GetUrlList = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request for downloading the field names
    ''' </summary>
    Public Shared Function GetFieldNameList(ByVal usrId As Long) As String
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "17"

        GetFieldNameList = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request for downloading all field information
    ''' </summary>
    ''' <param name="actDwnldDate">Downloaded date</param>
    Public Shared Function GetFieldList(ByVal usrId As Long, ByVal actDwnldDate As Date, ByVal docLst() As Long) As String
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("actDwnldDate")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "1"
        ' Unlike GetUrlList, there is no year-1600 case here, so whatever date is passed is always
        ' written through ValDate.
        xmlMgr.ValDate("actDwnldDate") = actDwnldDate

        ' If docLst is Nothing or has length 0, only the info table is produced. For docLst {5,
        ' 8}, a "doclst" table is added with two rows, docid 5 and docid 8.
        If Not docLst Is Nothing AndAlso docLst.Length > 0 Then

            xmlMgr.AddTable("doclst")
            xmlMgr.AddField("docid")

            For Each docid As Long In docLst
                ' Calling AddNew once per id puts each document id in its own row of the doclst
                ' table.
                xmlMgr.AddNew()
                xmlMgr.ValNum("docid") = docid
            Next
        End If

        GetFieldList = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request for adding/modifying a URL
    ''' </summary>
    Public Shared Function AddUrl(ByVal usrId As Long, ByVal famId As Long, ByVal memId As Long, ByVal urlId As Long, _
                            ByVal strLink As String, ByVal strText As String, ByVal isUpdate As Boolean)
        ' No return type is declared here, so the function returns Object holding the Source
        ' string. The same holds for every function below it.
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")

        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("famId")
        xmlMgr.AddField("memId")
        xmlMgr.AddField("urlId")
        xmlMgr.AddField("urlLink")
        xmlMgr.AddField("urlText")

        xmlMgr.AddNew()
        ' Only this function writes usrId with ValNum. All the others use ValStr.
        xmlMgr.ValNum("usrId") = usrId

        ' isUpdate alone picks the action: True gives "10" and False gives "9". The field layout
        ' is the same for both.
        If isUpdate Then
            xmlMgr.ValStr("action") = "10"
        Else
            xmlMgr.ValStr("action") = "9"
        End If

        xmlMgr.ValStr("famId") = famId.ToString
        xmlMgr.ValStr("memId") = memId.ToString
        ' urlId is sent for both actions, so an add still carries whatever id the caller passes,
        ' for example "0" for 0.
        xmlMgr.ValStr("urlId") = urlId.ToString
        xmlMgr.ValStr("urlLink") = strLink
        xmlMgr.ValStr("urlText") = strText

        AddUrl = xmlMgr.Source
    End Function


    ''' <summary>
    ''' XML request for adding a field
    ''' </summary>
    Public Shared Function AddField(ByVal fieldName As String, ByVal usrId As Long)
        ' The parameter order is fieldName and then usrId, the reverse of SetField and
        ' RenameField. Callers must match it by position.
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("fieldName")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "2"
        xmlMgr.ValStr("fieldName") = fieldName

        AddField = xmlMgr.Source
    End Function


    ''' <summary>
    ''' XML request for setting a field value
    ''' </summary>
    Public Shared Function SetField(ByVal usrId As Long, ByVal fieldId As Long, ByVal docid As Long, ByVal fieldVal As String)
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("docId")
        xmlMgr.AddField("fieldId")
        xmlMgr.AddField("fieldVal")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "3"
        ' docid and fieldId are Longs passed into ValStr, so they are converted implicitly to
        ' their decimal text.
        xmlMgr.ValStr("docId") = docid
        xmlMgr.ValStr("fieldId") = fieldId
        xmlMgr.ValStr("fieldVal") = fieldVal

        SetField = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request for removing a URL
    ''' </summary>
    Public Shared Function RemoveUrl(ByVal urlId As Long, ByVal usrId As Long)
        ' The id comes before usrId here, as in RemoveField and GetGroupPms. Both are Long, so
        ' swapping them still compiles but sends the wrong values.
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("urlId")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "11"
        xmlMgr.ValStr("urlId") = urlId

        RemoveUrl = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request for removing a field
    ''' </summary>
    Public Shared Function RemoveField(ByVal fieldId As Long, ByVal usrId As Long)
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("fieldId")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "4"
        xmlMgr.ValStr("fieldId") = fieldId

        RemoveField = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request to set group permissions
    ''' </summary>
    Public Shared Function SetGroupPms(ByVal usrId As Long, ByVal fieldId As Long, ByVal grpId As Long)
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("fieldId")
        xmlMgr.AddField("grpId")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "8"
        xmlMgr.ValStr("fieldId") = fieldId
        ' grpId is sent as given, with no check against the groups the server reported.
        xmlMgr.ValStr("grpId") = grpId

        SetGroupPms = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request to get group permissions
    ''' </summary>
    Public Shared Function GetGroupPms(ByVal fieldId As Long, ByVal usrId As Long)
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("fieldId")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "7"
        xmlMgr.ValStr("fieldId") = fieldId

        GetGroupPms = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request for renaming a field
    ''' </summary>
    Public Shared Function RenameField(ByVal usrId As Long, ByVal fieldId As Long, ByVal fieldName As String)
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("fieldId")
        xmlMgr.AddField("fieldName")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "5"
        xmlMgr.ValStr("fieldId") = fieldId
        xmlMgr.ValStr("fieldName") = fieldName

        RenameField = xmlMgr.Source
    End Function

    ''' <summary>
    ''' XML request for getting the history info
    ''' </summary>
    Public Shared Function GetHistory(ByVal usrId As Long, ByVal inFldId As Long, ByVal inDocId As Long)
        Dim xmlMgr As New IxsaLix.Data.XML.Manager

        xmlMgr.AddTable("info")
        xmlMgr.AddField("usrId")
        xmlMgr.AddField("action")
        xmlMgr.AddField("docId")
        xmlMgr.AddField("fieldId")
        xmlMgr.AddNew()
        xmlMgr.ValStr("usrId") = usrId
        xmlMgr.ValStr("action") = "6"
        ' docId is always written, so a document id of 0 is sent as "0" rather than left out.
        xmlMgr.ValStr("docId") = inDocId
        xmlMgr.ValStr("fieldId") = inFldId

        GetHistory = xmlMgr.Source
    End Function

End Class
