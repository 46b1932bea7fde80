' Runs the image-server preparation on one background thread. The thread loops until the load data
' reports its status checked or the loader closes. Each pass sends at most one batch, trying in
' order a status check of up to 25 items, a prepare of up to 5, and a query of up to 25. Every
' item in a sent batch is then finalized as successful. Communicator events are received only
' during the prepare request, because m_oIsEvents is attached there and detached for check and
' query.
Imports System.Threading
Imports QualeVo.Download.[Is].IsCommunicator


Namespace Download.Is.Prepare
    Friend Class IsPrepLoader
        Inherits BaseLoader


#Region "members"

        Private WithEvents m_oIsEvents As DownloadEventManager
        Private m_oIsInstance As IsCommunicator
        Private m_bClosing As Boolean = False

#End Region

#Region "New"
        Public Sub New(ByVal oDwnld As BaseDownload)
            MyBase.New(oDwnld)
            IsInstance()
        End Sub

        ''' <summary>
        ''' m_bClosing is set first so the worker loop and its offline wait end at their next check.
        ''' </summary>
        Public Overrides Sub Close()
            m_bClosing = True
            m_oIsEvents = Nothing
            If m_oIsInstance IsNot Nothing Then
                m_oIsInstance.Close()
            End If
            m_oIsInstance = Nothing
            MyBase.Close()
        End Sub
#End Region

#Region "Communicator"
        Public Function IsInstance() As IsCommunicator
            If m_oIsInstance Is Nothing Then
                ' Created on first use; unlike IsLoader, this loader attaches the communicator's
                ' events only while preparing.
                m_oIsInstance = New IsCommunicator
            End If
            Return m_oIsInstance
        End Function
#End Region

#Region "load"
        Dim m_oThread As Thread
        Public Overrides Sub StartLoading()
            ' A finished thread is forgotten, so a new one starts only when no live worker exists;
            ' a call made while the worker runs does nothing.
            If Not m_oThread Is Nothing AndAlso Not m_oThread.IsAlive Then
                m_oThread = Nothing
            End If
            If m_oThread Is Nothing Then
                m_oThread = New Thread(AddressOf THREAD_StartLoading)
                m_oThread.Priority = ThreadPriority.BelowNormal
                m_oThread.Name = "ISPREPSTARTLOADING"
                m_oThread.Start()
            End If
        End Sub

        'loop all items until server is happy
        Private Sub THREAD_StartLoading()

            While Not m_bClosing AndAlso Not m_oDwnld.loadData.checkStatus

                'Without online connection
                If Not IsInstance.isOnline Then
                    ' Offline, the download is deactivated and the thread polls every five
                    ' seconds; closing during that wait leaves the loop without reactivating.
                    m_oDwnld.Deactivate()
                    While Not m_bClosing AndAlso Not IsInstance.isOnline
                        Thread.Sleep(5000)
                    End While
                    If m_bClosing Then Exit While
                    m_oDwnld.Activate()
                End If

                Dim bRet As Boolean = False

                'first check
                If bRet = False Then
                    bRet = sendCheck(25)
                End If

                If bRet = False Then
                    bRet = sendPrepare(5)
                End If

                'then query
                If bRet = False Then
                    bRet = sendQuery(25)
                End If

                ' Every pass, including one that sent a batch, waits 100 ms before the next.
                Thread.Sleep(100)
            End While

            If m_bClosing AndAlso m_oIsInstance IsNot Nothing Then
                m_oIsInstance.Close()
                m_oIsInstance = Nothing
            End If


        End Sub

#Region "different loads"
        Private Function sendCheck(ByVal lMaxCount As Int32) As Boolean
            Dim lst As Hashtable
            Dim oExc As LoadException = Nothing
            lst = getToLoad(lMaxCount, DownloadDocument.eDocRequestMethod.DC_CHECK)
            ' An empty batch returns False so the worker moves on to the next request kind.
            If lst.Count > 0 Then

                m_oIsEvents = Nothing

                IsInstance.getIsStatus(lst, oExc)
                finalizeToLoad(lst)
                Return True
            End If
            Return False
        End Function
        Private Function sendPrepare(ByVal lMaxCount As Int32) As Boolean
            Dim lst As Hashtable
            Dim oExc As LoadException = Nothing
            lst = getToLoad(lMaxCount, DownloadDocument.eDocRequestMethod.DC_PREPARE_METHODS)
            If lst.Count > 0 Then

                ' Attaching the events here lets GotDocInfo save documents, and lets the response
                ' start and end bracket multi-edits, while the prepare request runs.
                m_oIsEvents = m_oIsInstance.downloadEvents

                IsInstance.queryOnServer(lst, oExc)
                finalizeToLoad(lst)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Uses queryOnServer as sendPrepare does, but with DC_QUERY_ALL items and with events
        ''' detached.
        ''' </summary>
        Private Function sendQuery(ByVal lMaxCount As Int32) As Boolean
            Dim lst As Hashtable
            Dim oExc As LoadException = Nothing
            lst = getToLoad(lMaxCount, DownloadDocument.eDocRequestMethod.DC_QUERY_ALL)
            If lst.Count > 0 Then

                'prevent prepLoad from handling this
                m_oIsEvents = Nothing

                IsInstance.queryOnServer(lst, oExc)
                finalizeToLoad(lst)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' The whole batch is finalized inside one multi-edit bracket, each item as LF_SUCCESS.
        ''' </summary>
        Private Sub finalizeToLoad(ByVal oLst As Hashtable)
            Dim oPat As IsLoadItem
            m_oDwnld.notifyStartMultiEdit()

            For Each oPat In oLst.Values
                'What happens to user aborted requests
                m_oDwnld.finalizeDocument(oPat, DownloadManager.eLoadFinished.LF_SUCCESS)
            Next

            m_oDwnld.notifyEndMultiEdit()
        End Sub

        ''' <summary>
        ''' Collects up to iCnt items whose document partly has the given request method, keyed by
        ''' sCc, sDocNo and sKd joined. The count drops for every match, including one with a
        ''' duplicate key. So with iCnt 2 and matches keyed A, A, B, only A is taken. The read-only
        ''' list is returned in the finally block.
        ''' </summary>
        Private Function getToLoad(ByVal iCnt As Int32, ByVal iRqTyp As DownloadDocument.eDocRequestMethod) As Hashtable
            Dim lst As New Hashtable

            Dim oLst As IDictionary(Of String, ILoadListItem)
            Dim oIterPat As IsLoadItem


            oLst = m_oDwnld.loadData.getReadOnlyLoadList

            Try
                oIterPat = Nothing

                For Each oEn As KeyValuePair(Of String, ILoadListItem) In oLst
                    oIterPat = oEn.Value

                    If iCnt > 0 AndAlso oIterPat.relatedDoc.isPartlySetMethod(iRqTyp) Then
                        'the item should be queried or a status clarification is missing

                        'do not break the loop at this point cause we need this doc (for status)
                        If Not lst.Contains(oIterPat.sCc & oIterPat.sDocNo & oIterPat.sKd) Then
                            lst.Add(oIterPat.sCc & oIterPat.sDocNo & oIterPat.sKd, oIterPat)
                        End If
                        iCnt -= 1
                    End If
                Next
            Finally
                m_oDwnld.loadData.ungetReadOnlyLoadList(oLst)
            End Try

            Return lst
        End Function


#End Region
#End Region

        Public Overrides ReadOnly Property isLoading() As Boolean
            Get
                Return False
            End Get
        End Property

#Region "ISEVENTS"
#Region "DocInfo"
        Private Sub m_oIsEvents_GotDocInfo(ByVal oPat As LoadItem) Handles m_oIsEvents.GotDocInfo
            'Page requests have to be handled by loadthread
            saveDoc(oPat)
            Exit Sub
        End Sub

#End Region
#Region "Startend Multiedit"
        Private Sub m_oIsEvents_ResponseStart() Handles m_oIsEvents.ResponseStart
            m_oDwnld.notifyStartMultiEdit()
        End Sub
        Private Sub m_oIsEvents_ResponseEnd() Handles m_oIsEvents.ResponseEnd
            m_oDwnld.notifyEndMultiEdit()
        End Sub
#End Region
#End Region

    End Class
End Namespace
