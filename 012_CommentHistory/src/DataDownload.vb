' Fetches a document's comment list, the comment status list, a family comment and additional
' field data on a background thread, and hands them out through three events. StartDownload starts
' a worker thread that first waits for permission from the shared MultipleCallHandler. It then
' either sends one batched request or makes separate calls, depending on whether the intern proxy
' is used for the family channel. Both paths raise FamCmtReady, DocCmtReady and AddFldReady in
' that order on the worker thread, so handlers that touch controls must marshal to the UI thread.
Imports SipServerComm
Imports IxsaLix.Diagnostics
Imports IxsaLix.Threading

Public Class DataDownload
    Public Event DocCmtReady(ByVal cmtStatList As DocCmtStatusList, ByVal cmtList As DocCommentList)
    Public Event FamCmtReady(ByVal cmt As String)
    Public Event AddFldReady(ByVal fldVals As AdditionalFieldDataList)

    Private meFamCmt As ServerDocComment = Nothing
    Private meCallHandler As MultipleCallHandler = Nothing
    ''' <summary>
    ''' Set by Cancel and read by the worker before events are raised; once it is true, this
    ''' instance raises no further events, but requests already under way still run to completion.
    ''' </summary>
    Private meCancelled As Boolean = False


    Public Sub New(ByVal usrId As Int64, ByVal inCallHandler As MultipleCallHandler)
        meCallHandler = inCallHandler
    End Sub

    Public Sub StartDownload(ByVal usrId As Int64, ByVal docId As Int64, ByVal memId As Int64, _
                             ByVal famId As Int64)
        DoDownload(usrId, docId, memId, famId)
    End Sub

    Private Sub DoDownload(ByVal usrId As Int64, ByVal docId As Int64, ByVal memId As Int64, _
                           ByVal famId As Int64)
        Dim lThread As New Threading.Thread(AddressOf THREAD_DoDownload)
        lThread.Name = "DoDownload"
        ' The ids travel as one array because the thread entry takes a single argument;
        ' THREAD_DoDownload reads them back by position.
        lThread.Start(New Int64() {usrId, docId, memId, famId})
    End Sub
    Private Sub THREAD_DoDownload(ByVal par As Int64())
        Try
            ' Waits up to 500 for the call handler to allow this call; if it refuses, the download
            ' is dropped and no event fires.
            If Not meCallHandler.MayHandle(500) Then Exit Sub

            If SimpleInterface.UseInternProxy(Constants.cCRFamily) Then
                DownloadSeparate(par(0), par(1), par(2))
            Else
                DownloadAll(par(0), par(1), par(2))
            End If
        Catch ex As Exception
            ' A failure before the events are raised ends the thread here, so listeners then
            ' receive nothing at all.
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Sub DownloadAll(ByVal usrId As Int64, ByVal docId As Int64, ByVal memId As Int64)
        Dim lCmtStatList As New DocCmtStatusList, lCmtList As New DocCommentList
        Dim lCmt As String = ""

        Dim lAddFld As New InAdditionalField

        Dim lXMLFieldList As New AdditionalFieldDataList

        'prepare the requests
        Dim lStrFamCmtReq As String = ServerFamComment.GetFamCommentXML(usrId, memId)

        Dim lStrCmtListReq As String

        Dim lStrCmtStatListReq As String

        Dim lStrAdditionalFieldRequest As String


        lStrCmtListReq = SipServerComm.ServerDocComment.GetCommentListXML( _
                        docId, memId, usrId)
        lStrCmtStatListReq = SipServerComm.ServerDocComment.GetCmtStatListXML(usrId)

        lStrAdditionalFieldRequest = lAddFld.CreateGetFieldDataXML(usrId, New Long() {docId}, False)

        'Do the request
        Dim lSrvResp As Collection = Nothing
        ' Bundles the four requests into one server round trip; the numbers 1 to 4 are the keys
        ' under which each reply is looked up in lSrvResp.
        Dim lCntRequest As New ServerRequestManager.Itf
        lCntRequest.Init(usrId)
        lCntRequest.AddRequest(Constants.cCRFamily, lStrCmtListReq, 1)
        lCntRequest.AddRequest(Constants.cCRFamily, lStrCmtStatListReq, 2)
        lCntRequest.AddRequest(Constants.cCRFamCmt, lStrFamCmtReq, 3)
        lCntRequest.AddRequest(Constants.cCRDocField, lStrAdditionalFieldRequest, 4)

        If meCancelled Then Exit Sub

        Dim lXml As String
        ' When GetResponse fails or a key is missing, the matching value keeps its initial empty
        ' list or empty string, and the events below still fire with those defaults unless
        ' cancelled.
        If lCntRequest.GetResponse(lSrvResp) Then
            If meCancelled Then Exit Sub
            lXml = ""
            If lSrvResp.Contains("1") Then
                lXml = lSrvResp.Item("1").xml
                lCmtList = ServerDocComment.CreateCommentListFromXML(New IxsaLix.Data.XML.Manager(lXml))
            End If
            If lSrvResp.Contains("2") Then
                lXml = lSrvResp.Item("2").xml
                lCmtStatList = ServerDocComment.CreateCmtStatusListFromXML(New IxsaLix.Data.XML.Manager(lXml))

            End If
            If lSrvResp.Contains("3") Then
                lXml = lSrvResp.Item("3").xml
                lCmt = ServerFamComment.ParseServerResponse(lXml)
            End If
            If lSrvResp.Contains("4") Then
                lXml = lSrvResp.Item("4").xml
                lXMLFieldList = lAddFld.CreateFiledDataList(lXml)
            End If

        End If

        If meCancelled Then Exit Sub

        RaiseEvent FamCmtReady(lCmt)
        RaiseEvent DocCmtReady(lCmtStatList, lCmtList)
        RaiseEvent AddFldReady(lXMLFieldList)
    End Sub

    Private Sub DownloadSeparate(ByVal usrId As Int64, ByVal docId As Int64, ByVal memId As Int64)

        ' Fetches the same data as DownloadAll through four independent blocking calls;
        ' cancellation is checked only after all of them return.
        Dim lCmtStatList As DocCmtStatusList = ServerDocComment.GetCmtStatusList(usrId)
        Dim lCmtList As DocCommentList = ServerDocComment.GetCommentList(docId, memId, usrId)
        Dim lCmt As String = ServerFamComment.GetComment(usrId, memId)

        Dim lAddFld As New InAdditionalField
        Dim lFldList As New AdditionalFieldList
        Dim lXMLFieldList As AdditionalFieldDataList = _
            lAddFld.GetFieldData(usrId, New Long() {docId}, 0, lFldList)

        If meCancelled Then Exit Sub

        RaiseEvent FamCmtReady(lCmt)
        RaiseEvent DocCmtReady(lCmtStatList, lCmtList)
        RaiseEvent AddFldReady(lXMLFieldList)

    End Sub

    Public Sub Cancel()
        meCancelled = True
    End Sub
End Class
