' Turns a server response about patent members into two lookup dictionaries, and builds the XML
' condition for a search by patent numbers. GetMemIdDocIds fills caller-owned dictionaries from
' one response, and CreatePatNoCondition serializes a list of number objects into a search
' request.
Imports System.Xml
Imports IxsaLix.Data
Imports WcfClient
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Data.Odbc

Public Class SipImport
#Region "Public Functions"
    ''' <summary>
    ''' Both dictionaries must exist beforehand. Each "Result" row adds its memId and its docId,
    ''' both labelled with cc, docno and kd joined by spaces; a repeated id makes Dictionary.Add
    ''' throw. Returns False for an invalid response or a missing Result table.
    ''' </summary>
    Public Function GetMemIdDocIds(ByRef memids As Dictionary(Of Long, String), ByRef docids As Dictionary(Of Long, String), ByVal res As String) As Boolean
        Dim resMng As New IxsaLix.Data.XML.Manager(res)

        GetMemIdDocIds = False
        If resMng.IsValid Then
            If resMng.SetTable("Result") Then
                While Not resMng.EOF
                    memids.Add(Convert.ToInt64(resMng.get_ValStr("memId")), resMng.get_ValStr("cc") & " " & resMng.get_ValStr("docno") & " " & resMng.get_ValStr("kd"))
                    docids.Add(Convert.ToInt64(resMng.get_ValStr("docId")), resMng.get_ValStr("cc") & " " & resMng.get_ValStr("docno") & " " & resMng.get_ValStr("kd"))
                    resMng.MoveNext()
                End While
                GetMemIdDocIds = True
            End If
        End If
    End Function
    Public Function CreatePatNoCondition(ByVal inPatNoList As ArrayList, ByVal searchOptions As Integer) As String
        Dim xMan As New IxsaLix.Data.XML.Manager
        Dim oPatNo As Object

        xMan.AddTable("patSearchinfo")
        xMan.AddField("searchOptions")
        xMan.AddNew()
        xMan.set_ValNum("searchOptions", searchOptions)

        xMan.AddTable("patlist")
        xMan.AddField("cc")
        xMan.AddField("dn")
        xMan.AddField("kd")

        ' Elements are read late-bound, so each must expose cc, docno and kd members; docno is
        ' written to the "dn" field.
        For Each oPatNo In inPatNoList
            xMan.AddNew()
            xMan.set_Value("cc", oPatNo.cc)
            xMan.set_Value("dn", oPatNo.docno)
            xMan.set_Value("kd", oPatNo.kd)
        Next
        Return xMan.Source
    End Function
#End Region
End Class
