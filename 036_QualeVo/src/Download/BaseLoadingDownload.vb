Namespace Download
    ''' <summary>
    ''' Implements the base for all downloads which load LoadItems.
    '''
    ''' This class is meant for the asynchronous Loading of patents from the server
    ''' or any other network/disk based location.
    ''' </summary>
    ''' <remarks>
    ''' The Loading will occure asyncronous and threadsafe.
    ''' </remarks>
    Friend MustInherit Class BaseLoadingDownload : Inherits BaseDownload
        ''' <summary>
        ''' The download state that a document needs before this downloader takes it.
        ''' </summary>
        Protected m_lDependsOnStat As IsDefs.eLdStat
        ''' <summary>
        ''' Set while this downloader has the document queued or loading.
        ''' </summary>
        Protected m_lSetToStatOnLoad As IsDefs.eLdStat
        ''' <summary>
        ''' Set when a load ends in success or failure, but not when it is cancelled.
        ''' </summary>
        Protected m_lSetToStatOnDone As IsDefs.eLdStat
        ''' <summary>
        ''' Set only when a load succeeds.
        ''' </summary>
        Protected m_lSetToStatOnSucc As IsDefs.eLdStat
        Private m_oDM As DownloadManager
        Private m_oLoader As BaseLoader
        Private m_oGui As GUI.GuiInterface
        Protected MustOverride Function createLoader() As BaseLoader
        Protected MustOverride Function createLoadItem(ByVal oRelatedDoc As DownloadDocument) As Download.LoadItem
        Public Sub New( _
            ByVal oDM As DownloadManager, _
            ByVal lDependsOnStat As IsDefs.eLdStat, _
            ByVal lSetToStatLoad As IsDefs.eLdStat, _
            ByVal lSetToStatDone As IsDefs.eLdStat, _
            ByVal lSetToStatSucc As IsDefs.eLdStat)

            ' m_oLoadData already exists here, because the base field initializer runs before this
            ' constructor body.
            m_oLoadData.loader = Me
            m_oDM = oDM
            m_lDependsOnStat = lDependsOnStat
            m_lSetToStatOnLoad = lSetToStatLoad
            m_lSetToStatOnDone = lSetToStatDone
            m_lSetToStatOnSucc = lSetToStatSucc
        End Sub
        ''' <summary>
        ''' The loader is freed first, so its threads stop before the manager and GUI references are
        ''' cleared.
        ''' </summary>
        Public Overrides Sub Close()
            freeLoader()
            m_oDM = Nothing
            m_oGui = Nothing
            MyBase.Close()
        End Sub
        '----------------------------------------------------------------------
        ' B2 - The part of the class which intermits with other classes
        '----------------------------------------------------------------------
        Protected ReadOnly Property dwnldMng() As DownloadManager
            Get
                Return m_oDM
            End Get
        End Property
        ''' <summary>
        ''' Starts the downloader for the given list.
        ''' 
        ''' - If all documents are still in load, it does not load any.
        ''' - If there is no loader active, it starts the loader and loads
        '''     documents until there are SynchLoadCount documents loading
        ''' - If there is a loader active, it starts to load documents until
        '''     there are SynchLoadCount documents loading
        ''' </summary>
        ''' <param name="oDwnldLst"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function startDownload( _
            ByRef oDwnldLst As IDictionary(Of String, Download.ILoadListItem), _
            ByRef dwnldGui As GUI.GuiInterface) _
        As Boolean
            ' Items pushed out of the load list by higher-boost documents. They are cancelled as
            ' UNHANDLED only after the write suspension is lifted.
            Dim vRem As New List(Of ILoadListItem)
            Dim oLoadList As IDictionary(Of String, Download.ILoadListItem) = _
                loadData.getReadOnlyLoadList
            ' Counts documents that were already queued plus those newly queued. Zero means no
            ' loader start and a False result.
            Dim lRem As Integer
            Dim lCnt As Integer
            Dim oAbort As LoadItem
            Dim bDoMultiEdit As Boolean

            ' A9
            Dim oTools As New IsTools
            lCnt = 0

            oAbort = Nothing
            bDoMultiEdit = False

            ' Documents that can not be loaded generally and are finished directly
            Dim vDone As New ArrayList

            Try
                ' This Return still runs the Finally, so the read-only list is always handed back.
                If Me.isActive = False Then Return False
                ' Stored before anything can reach cancelDownload or the multi-edit calls, which
                ' use m_oGui.
                m_oGui = dwnldGui

                ' This one is very important:
                ' If the complete list of documents to load is locked that means that
                ' no other thread is accessing the list. As accesses are only received
                ' here or in the cancelDownload() procedure there is now way that another
                ' imgDwnldMng thread can change the regarded docs.
                '
                Dim oMonitor As DictWrap = CType(DirectCast(oDwnldLst, DictMonitor).toMonitor, DictWrap)
                ' Writes to the requested list are held back while it is enumerated, so the loop
                ' sees a fixed set of entries.
                oMonitor.bSuspendWrite = True
                For Each oPatKVP As KeyValuePair(Of String, Download.ILoadListItem) In oDwnldLst
                    Dim oPat As DownloadDocument = _
                        CType(oPatKVP.Value, DownloadDocument)
                    ' A9
                    lCnt = lCnt + 1

                    Dim sKey As String = oPat.getUniqueKey

                    '---------------------------------------------------------------
                    ' Test: Is the patent already in the list of queueed patents
                    ' -> Yes
                    '---------------------------------------------------------------
                    If oLoadList.ContainsKey(sKey) = True Then
                        lRem = lRem + 1
                    Else
                        '---------------------------------------------------------------
                        ' Test if downloadCount > SynchCount
                        '---------------------------------------------------------------
                        Dim bLoadIt As Boolean = True
                        ' At capacity, a new document gets in only if its boost is strictly
                        ' greater than that of the least-priority loading item. For example, a new
                        ' boost of 2 against 1 is admitted, while 1 against 1 keeps the running
                        ' item.
                        If m_oLoadData.getLoadCount >= syncLoadCount Then
                            oAbort = CType(m_oLoadData.getWithLeastPrio, LoadItem)
                            If oAbort Is Nothing Then
                                ' There are more syncLoads active than loader threads. This can happen with
                                ' LT_Figs
                                bLoadIt = False

                            Else
                                If oPat.boost <= oAbort.boost Then
                                    bLoadIt = False
                                End If
                            End If
                        End If
                        '---------------------------------------------------------------
                        ' If it shall be loaded and can be loaded, insert it
                        '---------------------------------------------------------------
                        If bLoadIt = True AndAlso doesHandle(oPat) Then
                            Dim oLoadItem As LoadItem = createLoadItem(oPat)
                            ' Checked again after createLoadItem. A document that now fails is not
                            ' queued and is finished directly.
                            If doesHandle(oPat) Then
                                oPat.setStat(m_lSetToStatOnLoad)
                                ' The GUI multi-edit is opened once, at the first admitted
                                ' document, and closed after the finished items are handled.
                                If bDoMultiEdit = False Then
                                    dwnldGui.startListMultiEdit()
                                End If
                                bDoMultiEdit = True
                                dwnldGui.updateDocEntry(oPat)
                                lRem = lRem + 1

                                ' Insert into the download list
                                m_oLoadData.addToLoadlist(oLoadItem)

                                ' Pre-process the load item (used in fig download for warnings)
                                preprocessNewLoadItem(oLoadItem)

                                ' Cancel the last loaded patent if too much patents load.
                                If m_oLoadData.getLoadCount > syncLoadCount And oAbort Is Nothing = False Then
                                    vRem.Add(oAbort)
                                    m_oLoadData.deleteFromLoadlist(oAbort, False)
                                End If
                            Else
                                ' The patent can not be loaded generally, 
                                ' go directly.
                                vDone.Add(oLoadItem)
                            End If
                        End If

                    End If

                Next
                ' If writes were held back during the loop, the suspension is lifted while the
                ' load list is locked.
                If oMonitor.hasSuspended Then
                    Dim oNewList As IDictionary(Of String, Download.ILoadListItem) = _
                        m_oLoadData.CRIT_getLockedLoadList()
                    oMonitor.bSuspendWrite = False
                    m_oLoadData.CRIT_unlockLoadList(oNewList)
                Else
                    oMonitor.bSuspendWrite = False
                End If


                ' Runs after the suspension is lifted, because cancelling updates the load list
                ' and the GUI.
                If vRem.Count > 0 Then
                    Me.cancelDownload(vRem, IsDefs.eLdStat.UNHANDLED)
                End If
            Finally
                m_oLoadData.ungetReadOnlyLoadList(oLoadList)
            End Try

            ' Handle the patents already finished
            For Each oDone As LoadItem In vDone
                directFinishRaiseMissingEvents(oDone)
                finalizeDocument(oDone, DownloadManager.eLoadFinished.LF_SUCCESS)
            Next


            If bDoMultiEdit = True Then
                dwnldGui.endListMultiEdit()
            End If
            ' GUI: END MULTIEDIT

            If lRem = 0 Then Return False

            ' On success the download is marked active. On failure the loader is freed, so the
            ' next start creates a fresh one.
            If startLoader() = True Then
                ' Avoid re-starting of the download
                m_bDwnldActive = True
                Return True
            Else
                freeLoader()
                Return False
            End If

        End Function
        ''' <summary>
        ''' Optional pre-processing function for loaded items
        ''' </summary>
        ''' <param name="oPat"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub preprocessNewLoadItem(ByVal oPat As Download.LoadItem)

        End Sub
        ''' <summary>
        ''' Overrideable function for subclasses so serve missing stats after
        ''' the succ
        ''' </summary>
        ''' <param name="oPat"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub directFinishRaiseMissingEvents(ByVal oPat As LoadItem)

        End Sub
        Private Sub AddXmlDoc(ByRef xml As Common.myXml, ByRef docety As DownloadDocument)
            xml.AddNew()
            xml.SetValue("CC", docety.cc)
            xml.SetValue("DocNo", docety.docno)
            xml.SetValue("KD", docety.kd)
        End Sub

        ''' <summary>
        ''' The order of checks matters. A document already in this downloader's load state is
        ''' accepted before any done or failed flag is looked at.
        ''' </summary>
        Public Overrides Function doesHandle(ByVal oPat As DownloadDocument) As Boolean
            ' Is actually loaded
            If oPat.isSetStat(m_lSetToStatOnLoad) Then Return True

            '-------------------------------------------------------------------------
            ' Check 1: Has the patent the needed state?
            '-------------------------------------------------------------------------
            If oPat.isSetStat(m_lDependsOnStat) = False Then Return False
            '-------------------------------------------------------------------------
            ' Check 2: Has the Patent already been loaded?
            '-------------------------------------------------------------------------
            If oPat.isSetStat(m_lSetToStatOnDone) Then Return False
            If oPat.isSetStat(m_lSetToStatOnSucc) Then Return False
            ' A document that any downloader is loading is refused.
            If oPat.isSetStat(IsDefs.eLdStat.LOADING_ANY) Then Return False
            If oPat.isSetStat(IsDefs.eLdStat.DONE_CANCELED) Then Return False
            If oPat.isSetStat(IsDefs.eLdStat.DONE_FAILED) Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Read only property which describes how many documents must be load simultaniously
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' This value determines the reaction of the Downloader when it
        ''' looks for the next PATENT_OBJ to load after the last loading 
        ''' has completed. It will check the loadLst for a Count of entries.
        ''' If there are less than SynchCount entries, it will start the 
        ''' next download. If not, it will not check for the next patent to 
        ''' load.
        '''
        ''' By using a value > 1 you tell the Downloader that it can downoad
        ''' the so many objects simultanious. As those downloads are also 
        ''' asynchron, but without Threading, the Callback controls the download
        ''' from the very beginning.
        ''' </remarks>
        Protected Overridable ReadOnly Property syncLoadCount() As Integer
            Get
                ' Default number of documents loading at the same time. startDownload displaces
                ' queued items beyond this count.
                Return 2
            End Get
        End Property
        '---------------------------------------------------------------------------
        ' B5 - Loader
        '---------------------------------------------------------------------------
        Protected Sub freeLoader()
            ' The field is cleared before Close, so the closing loader is no longer reachable
            ' through m_oLoader.
            If m_oLoader Is Nothing Then Exit Sub
            Dim oLoader As BaseLoader = m_oLoader
            m_oLoader = Nothing
            If oLoader Is Nothing = False Then oLoader.Close()
            oLoader = Nothing
        End Sub
        Protected ReadOnly Property getLoader() As BaseLoader
            Get
                ' Creates the loader on first use. It may still return Nothing if createLoader
                ' gives none.
                checkLoader()
                Return m_oLoader
            End Get
        End Property
        Protected Function checkLoader() As Boolean
            If m_oLoader Is Nothing Then
                m_oLoader = createLoader()
            End If
            If m_oLoader Is Nothing Then
                Return False
            Else
                Return True
            End If

        End Function
        Protected Function startLoader() As Boolean
            If checkLoader() Then
                m_oLoader.StartLoading()
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Checks if all requsted pages are loaded, then checks the doc save state.
        ''' </summary>
        ''' <param name="opat"></param>
        ''' <returns>True if the patent has been handled, then no further
        ''' interaction is needed. False if the patent is not handled and the save cycle should
        ''' be cancelled.</returns>
        ''' <remarks></remarks>
        Public Function checkAndFinalize( _
            ByRef opat As LoadItem) _
        As Boolean
            ' The document is finalized as success only once checkPatDone is True.
            If checkPatDone(opat) = True Then
                Me.finalizeDocument(opat, DownloadManager.eLoadFinished.LF_SUCCESS)
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Tests if all pages of this Patent are processed.
        ''' </summary>
        ''' <param name="opat"></param>
        ''' <returns>True if the patent has been processed</returns>
        ''' <remarks></remarks>
        Public Overridable Function checkPatDone( _
            ByRef opat As LoadItem) _
        As Boolean
            Dim bFinished As Boolean = True
            ' The document info must be saved before any page can complete the document.
            If opat.Saved = True Then
                ' Pages are indexed from 1 to pgCnt. With a pgCnt of 0 and the info saved, the
                ' document counts as finished.
                For lpgCnt As Integer = 1 To opat.pgCnt
                    Dim oPage As LoadItemPage = opat.pg(lpgCnt)
                    If oPage.Done = True Then
                        If oPage.Saved = False Then
                            ' bFinalize is False here so that saving a page does not recurse back
                            ' into checkAndFinalize.
                            savePage(opat, oPage.pgNo, False)
                        End If
                    Else
                        ' Only requested pages keep a document open. Unrequested pages that are
                        ' not done are ignored.
                        If CBool(opat.pgRequested(lpgCnt)) Then bFinished = False
                    End If
                Next
            Else
                bFinished = False
            End If
            Return bFinished
        End Function
        ''' <summary>
        ''' Parse the doc infos to GUI and set the doc to saved
        ''' </summary>
        ''' <param name="opat"></param>
        ''' <remarks></remarks>
        Public Sub saveDoc(ByVal opat As LoadItem)
            If opat.Saved = False Then
                ' Saved is set before raising, so a re-entrant call from an event handler skips
                ' the document.
                opat.Saved = True
                raise_GotDocInfo(opat)
                checkAndFinalize(opat)
            End If
        End Sub
        ''' <summary>
        ''' Parse the page data to GUI, set it to saved and perform
        ''' a checkError
        ''' </summary>
        ''' <param name="opat"></param>
        ''' <param name="lpg"></param>
        ''' <remarks></remarks>
        Public Sub savePage(ByRef opat As LoadItem, ByRef lpg As Integer, Optional ByVal bFinalize As Boolean = True)
            Dim oPage As LoadItemPage = opat.pg(lpg)
            ' A missing page, or a page without data, is a no-op.
            If oPage Is Nothing Then Exit Sub
            If oPage.hasData = True Then
                If oPage.Saved = False Then
                    raise_GotPageData(opat, lpg, oPage.Data)
                    ' The page is marked saved and its data is dropped after the GUI has received
                    ' it, which frees the bytes.
                    oPage.Saved = True
                    oPage.Data = Nothing
                    If bFinalize = True Then checkAndFinalize(opat)
                End If
            End If
        End Sub

        ''' <summary>
        ''' returns the availability state (Total positiver 
        ''' (True) or Total negativer (False) positiver/negativer
        ''' </summary>
        '''<remarks></remarks>
        Public Sub raise_FetchIsDocAvailable(ByVal oPat As LoadItem, ByRef res As Boolean)
            ' res stays False when there is no cache or the status does not match.
            res = False
            Dim myCache As common.ImgDwnldCache = DorviRenGlob.getCache(oPat.relatedDoc.cacheId)
            If myCache Is Nothing Then Exit Sub
            ' Only a document status of exactly 7 counts as available.
            If myCache.GetDocStatus(oPat.sCc, oPat.sDocNo, oPat.sKd, 0) = IsDefs.IStatusCode.DC_COMPLETE Then
                res = True
            End If
        End Sub
        Public Sub raise_FetchIsPageAvailable(ByVal oPat As LoadItem, ByVal pgno As Integer, ByRef res As Boolean)
            res = False
            ' The page check uses the cacheId of the load item, while the document check uses that
            ' of the related document.
            Dim myCache As common.ImgDwnldCache = DorviRenGlob.getCache(oPat.cacheId)
            If myCache Is Nothing Then Exit Sub
            ' Only a page status of exactly 1 counts as available.
            If myCache.GetPageStatus(oPat.sCc, oPat.sDocNo, oPat.sKd, pgno) = IsDefs.IStatusCode.PG_AVAILABLE Then
                res = True
            End If
        End Sub
        Public Sub raise_StartDocLoad(ByVal oPat As Download.LoadItem, ByRef pgMax As Integer)
            m_oDM.raise_StartDocLoad(oPat.relatedDoc, pgMax)
        End Sub

        Public Sub raise_NothingToLoad(ByRef isOk As Boolean)
            ' Cleared before notifying, so a handler that starts a new download sees this
            ' downloader as idle.
            m_bDwnldActive = False
            m_oDM.raise_NoMorePatents(isOk)
        End Sub

        Public Sub raise_GotDocInfo(ByVal oPat As Download.LoadItem)
            m_oDM.raise_GotDocInfo(oPat.relatedDoc, oPat.pgCnt, _
                    oPat.bibPos, _
                    oPat.dscPos, _
                    oPat.clmPos, _
                    oPat.figPos, _
                     oPat.repPos)
        End Sub
        Public Sub raise_PgLoad(ByVal oPat As Download.LoadItem, ByVal pgRead As Integer)
        End Sub
        Public Sub raise_GotPageData(ByVal oPat As Download.LoadItem, ByVal pgno As Integer, ByRef data() As Byte)
            m_oDM.raise_GotPageData(oPat.relatedDoc, pgno, data)
        End Sub
        Public Sub raise_AbortLoading()
            m_oDM.raise_AbortLoading()
        End Sub

        Private Sub setDocStatusEnd( _
            ByVal oPat As Download.LoadItem, ByVal lStat As DownloadManager.eLoadFinished)
            ' The load state is always cleared. The done state is set for success and failure, and
            ' the success state only for success.
            oPat.relatedDoc.unsetStat(m_lSetToStatOnLoad)
            If lStat <> DownloadManager.eLoadFinished.LF_CANCELED Then
                oPat.relatedDoc.setStat(m_lSetToStatOnDone)
            End If
            If lStat = DownloadManager.eLoadFinished.LF_SUCCESS Then
                oPat.relatedDoc.setStat(m_lSetToStatOnSucc)
            End If

        End Sub
        ''' <summary>
        ''' Deletes the LoadItem "opat" from the loadList (resets it) and raises
        ''' the documentEnd event.
        ''' </summary>
        ''' <param name="oPat"></param>
        ''' <remarks></remarks>
        Public Sub finalizeDocument( _
            ByVal oPat As Download.LoadItem, ByVal lStat As DownloadManager.eLoadFinished)

            ' States are set first, then the item is removed, and only then is the end event
            ' raised. Listeners therefore see the final state and a list without this document.
            setDocStatusEnd(oPat, lStat)

            ' Unload the item
            m_oLoadData.deleteFromLoadlist(oPat.relatedDoc, False)
            ' Raise the document end
            m_oDM.raise_LoaderFinishedDoc(oPat.relatedDoc, Me, lStat)
        End Sub

        ''' <summary>
        ''' Accepts either a real LoadItem or an entry holding only document parameters. The latter
        ''' is resolved to the loading instance through its unique key.
        ''' </summary>
        Public Overrides Sub cancelDownload(ByVal oPat As Download.ILoadListItem, ByVal lSetToStat As IsDefs.eLdStat)
            ' Get Item again (that's how the loaddatamonitor works)
            Dim oLoadItem As LoadItem
            ' So ... If oPat is already a loadItem, we are okay with it
            ' The loadList may contain another instance, as the list
            ' knows two kinds of entries:
            ' * Only the document params, which get compared to add entries
            ' * The actually loadItem-class which is the actual loading instance
            If TypeOf oPat Is LoadItem Then
                oLoadItem = CType(oPat, LoadItem)
            Else
                oLoadItem = CType(m_oLoadData.getItem(oPat.getUniqueKey), LoadItem)
            End If

            ' If the item is not found, cancel it from the CacheManager and go off
            If oLoadItem Is Nothing Then
                ' No loading instance was found, so only the list entry for these parameters is
                ' removed.
                m_oLoadData.deleteFromLoadlist(oPat, False)
            End If

            If oLoadItem Is Nothing = False Then
                ' Cancel the Item, set it unactive
                oLoadItem.relatedDoc.dropSubData(Me.loaderId)
                Me.finalizeDocument(oLoadItem, DownloadManager.eLoadFinished.LF_CANCELED)

                ' m_oGui is set only by startDownload. This call expects a download to have been
                ' started.
                m_oGui.updateDocEntry(oLoadItem.relatedDoc)
            End If
        End Sub
        ''' <summary>
        ''' m_oGui is set only by startDownload. Multi-edit notifications expect it to be present.
        ''' </summary>
        Public Overrides Sub notifyStartMultiEdit()
            m_oGui.startListMultiEdit()
        End Sub

        Public Overrides Sub notifyEndMultiEdit()
            m_oGui.endListMultiEdit()
        End Sub
    End Class

End Namespace
