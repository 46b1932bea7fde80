' Sends migration requests for named items through a SimpleInterface this class creates itself,
' and turns the XML replies into lists of KeyNameType. Migrate sends names with action 2 and reads
' id/name pairs from the reply's ass table. MigrateInstant sends ids with action 1 and maps each
' returned atid back to the caller's item, giving it the returned auid. Both ignore the Boolean
' and result code of ExecuteProcess and rely on parsing the reply. They throw when the reply is
' not valid XML or lacks the expected table.
Imports IxsaLix.Data.XML
Imports IxsaLix.Types

Public Class SipStd

    ''' <summary>
    ''' Protected so derived classes use the same connection object.
    ''' </summary>
    Protected m_svr As SimpleInterface

    Public Sub New()
        m_svr = New SimpleInterface
    End Sub

    Public Function Migrate(ByVal appnameList As List(Of KeyNameType)) As List(Of KeyNameType)

        Dim xmlRequest As String
        Dim xmlResponse As String
        Dim xmlResult As Long

        xmlRequest = GetMigrateXml(appnameList)
        xmlResponse = ""
        m_svr.ExecuteProcess(ServerObject.Type.AnlOptions, xmlRequest, xmlResponse, xmlResult)

        ' An empty or invalid reply makes ParseAssTableToDict throw, so failures show up as
        ' exceptions rather than an empty list.
        Migrate = ParseAssTableToDict(xmlResponse)

    End Function

    Public Function MigrateInstant(ByVal appnameList As List(Of KeyNameType)) As List(Of KeyNameType)

        Dim xmlRequest As String
        Dim xmlResponse As String
        Dim xmlResult As Long
        Dim keyNameHash As Dictionary(Of Integer, KeyNameType)

        xmlRequest = GetMigrateInstantXml(appnameList)
        xmlResponse = ""
        m_svr.ExecuteProcess(ServerObject.Type.AnlOptions, xmlRequest, xmlResponse, xmlResult)

        keyNameHash = New Dictionary(Of Integer, KeyNameType)

        ' Keys are the input ids converted to Integer; an id outside Int32 range makes CInt throw,
        ' and two items with the same id make Add throw.
        For Each itm As KeyNameType In appnameList
            keyNameHash.Add(CInt(itm.Id), itm)
        Next

        Dim ndxMngr As New Manager(xmlResponse)

        If ndxMngr.IsValid Then
            If Not ndxMngr.SetTable("atidToAuidList") Then Throw New Exception("Server returned invalid xml")

            Dim retSgtlst As New List(Of KeyNameType)
            Dim atid As Long
            Dim auid As Long

            Do While Not ndxMngr.EOF
                atid = ndxMngr.ValNum("atid")
                auid = ndxMngr.ValNum("auid")

                If keyNameHash.ContainsKey(CInt(atid)) Then
                    ' Updates the caller's own item in place, then removes its key, so a repeated
                    ' atid in the reply falls into the Else branch and throws. For example, an
                    ' item with Id 7 and a reply row with atid 7 and auid 301 ends up in the
                    ' result with Id 301.
                    keyNameHash(CInt(atid)).Id = auid
                    retSgtlst.Add(keyNameHash(CInt(atid)))
                    keyNameHash.Remove(CInt(atid))
                Else
                    Throw New Exception("Server returned invalid data")
                End If

                ndxMngr.MoveNext()
            Loop

            ' Items the server did not return are simply absent from the result.
            MigrateInstant = retSgtlst
        Else
            Throw New Exception(xmlResponse)
        End If

    End Function

    Private Function GetMigrateXml(ByVal assnameList As List(Of KeyNameType)) As String

        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("action")
        xmlManager.AddNew()
        xmlManager.ValNum("action") = 2
        xmlManager.AddTable("assnames")
        xmlManager.AddField("assname")

        For Each k As KeyNameType In assnameList
            Call xmlManager.AddNew()
            xmlManager.ValStr("assname") = k.Name
        Next

        Return xmlManager.Source

    End Function 'GetMigrateXml

    Private Function GetMigrateInstantXml(ByVal assnameList As List(Of KeyNameType)) As String

        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("action")
        xmlManager.AddNew()
        xmlManager.ValNum("action") = 1
        xmlManager.AddTable("atlist")
        xmlManager.AddField("atid")

        For Each k As KeyNameType In assnameList
            Call xmlManager.AddNew()
            ' Ids are written as strings in the atid field.
            xmlManager.ValStr("atid") = CStr(k.Id)
        Next


        Return xmlManager.Source

    End Function 'GetMigrateInstantXml

    Private Function ParseAssTableToDict(ByVal inXml As String) As List(Of KeyNameType)

        Dim mngr As New Manager(inXml)

        If mngr.IsValid Then
            If Not mngr.SetTable("ass") Then Throw New Exception("Server returned invalid xml")

            Dim retSgtlst As New List(Of KeyNameType)

            Do While Not mngr.EOF
                Dim sgt As New KeyNameType

                sgt.Id = mngr.ValNum("auid")
                sgt.Name = mngr.ValStr("assa")
                ' Copies into a new KeyNameType built from the read values, rather than adding the
                ' temporary sgt itself.
                retSgtlst.Add(New KeyNameType(sgt.Id, sgt.Name))

                mngr.MoveNext()
            Loop

            ParseAssTableToDict = retSgtlst
        Else
            Throw New Exception("Server returned invalid xml")
        End If

    End Function

    Private Function ParseAssTableToHashTable2(ByVal inXml As String) As List(Of KeyNameType)

        Dim mngr As New Manager(inXml)

        If mngr.IsValid Then
            If Not mngr.SetTable("ass") Then Throw New Exception("Server returned invalid xml")

            Dim retSgtlst As New List(Of KeyNameType)

            Do While Not mngr.EOF
                Dim sgt As New KeyNameType

                sgt.Id = mngr.ValNum("auid")
                sgt.Name = mngr.ValStr("assa")
                retSgtlst.Add(sgt)

                mngr.MoveNext()
            Loop

            ParseAssTableToHashTable2 = retSgtlst
        Else
            Throw New Exception("Server returned invalid xml")
        End If

    End Function 'ParseAssTableToHashTable2

End Class 'SipStd
