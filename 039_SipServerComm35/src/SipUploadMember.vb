' Sends a list of member ids to the server as a static result under SBOUploadPatents, through the
' SimpleInterface given to the constructor. Upload asks for the table content and returns the raw
' reply. GetServerTab asks without content and reads only the result table's id and size from the
' reply's info table. Both go through UploadMemIds, which returns an empty string when the call
' fails.
Imports IxsaLix.Data.XML

Public Class SipUploadMember

    Private meSimpleItf As SimpleInterface = Nothing

    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    Public Function GetServerTab(ByVal usrId As Long, _
                                 ByVal memIds() As Long) As SipResultSet

        Return GetSvrTabFromXML(UploadMemIds(usrId, memIds, False))

    End Function

    Public Function Upload(ByVal usrId As Long, _
                           ByVal memIds() As Long) As String

        Return UploadMemIds(usrId, memIds, True)

    End Function

    Private Function UploadMemIds(ByVal usrId As Long, _
                                  ByVal memIds() As Long, _
                                  ByVal loadContent As Boolean) As String

        Dim xmlManager As New Manager
        Dim xmlResponse As String = ""
        Dim retVal As Boolean = False
        Dim resultCnt As Long = 0
        Dim svrTabId As Long = -1

        xmlManager.AddTable("info")
        xmlManager.AddField("usrId")
        xmlManager.AddField("staticresult")
        xmlManager.AddField("gettabcontent")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValBool("staticresult") = True
        xmlManager.ValBool("gettabcontent") = loadContent

        xmlManager.AddTable("memlist")
        xmlManager.AddField("mid")

        For Each mItm As Long In memIds
            xmlManager.AddNew()
            xmlManager.ValNum("mid") = mItm
        Next

        retVal = meSimpleItf.ExecuteProcessF(ServerObject.Type.SBOUploadPatents, xmlManager.Source, xmlResponse, resultCnt, False)

        If retVal Then
            Return xmlResponse

        Else
            Return ""

        End If

    End Function

    Private Function GetSvrTabFromXML(ByVal inXml As String) As SipResultSet

        Dim xmlMngr As New Manager(inXml)
        ' This default is returned when the reply is empty, invalid or has no info row, as after a
        ' failed upload.
        Dim retVal As New SipResultSet(-99, "<NotSet>", 0)

        If xmlMngr.IsValid Then

            If xmlMngr.SetTable("info") Then
                If Not xmlMngr.EOF Then
                    ' svrtabid and max from the first info row build the result set.
                    retVal = New SipResultSet(xmlMngr.ValNum("svrtabid"), xmlMngr.ValNum("max"))
                End If

            End If

        End If

        Return retVal

    End Function

End Class
