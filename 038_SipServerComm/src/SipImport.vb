' Converts between the server's XML tables and patent numbers. GetMemIdDocIds walks the Result
' table with the Manager's row cursor and fills two id-keyed lookups. CreatePatNoCondition builds
' a request with one search-options row followed by one patlist row per patent.
Imports IxsaLix.Types
Imports IxsaLix.Data.XML
Imports IxsaLix.Search
Imports IxsaLix.Diagnostics

Public Class SipImport

    ''' <summary>
    ''' Each value in both dictionaries is "cc docno kd", joined by single spaces. The return value
    ''' is True when the Result table was read.
    ''' </summary>
    Public Function GetMemIdDocIds(ByRef memids As Dictionary(Of Long, String), ByRef docids As Dictionary(Of Long, String), ByVal res As String) As Boolean
        Dim rngResult As Boolean = False

        Dim resMng As New Manager(res)

        If resMng.IsValid AndAlso resMng.SetTable("Result") Then
            While Not resMng.EOF
                ' Both lookups get the same "cc docno kd" text for a row. A repeated memId or
                ' docId makes Add throw, and the rows added before it stay in the dictionaries.
                memids.Add(Convert.ToInt64(resMng.ValStr("memId")), resMng.ValStr("cc") & " " & resMng.ValStr("docno") & " " & resMng.ValStr("kd"))
                docids.Add(Convert.ToInt64(resMng.ValStr("docId")), resMng.ValStr("cc") & " " & resMng.ValStr("docno") & " " & resMng.ValStr("kd"))
                resMng.MoveNext()
            End While
            ' True only means the table was found. An empty Result table still returns True and
            ' leaves both dictionaries unchanged.
            rngResult = True
        End If

        Return rngResult
    End Function

    Public Function CreatePatNoCondition(inPatNoList As ArrayList, searchOptions As Integer) As String

        Dim xmlReqMng As New Manager

        xmlReqMng.AddTable("patSearchinfo")
        xmlReqMng.AddField("searchOptions")
        xmlReqMng.AddNew()
        xmlReqMng.ValNum("searchOptions") = searchOptions

        xmlReqMng.AddTable("patlist")
        xmlReqMng.AddField("cc")
        xmlReqMng.AddField("dn")
        xmlReqMng.AddField("kd")

        ' Each item is read late-bound through its cc, docno and kd members and becomes one
        ' patlist row.
        For Each tmpPatLS In inPatNoList
            xmlReqMng.AddNew()
            xmlReqMng.Value("cc") = tmpPatLS.cc
            xmlReqMng.Value("dn") = tmpPatLS.docno
            xmlReqMng.Value("kd") = tmpPatLS.kd
        Next

        Return xmlReqMng.Source
    End Function

End Class
