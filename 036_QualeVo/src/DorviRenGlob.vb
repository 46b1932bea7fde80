Imports System.Runtime.InteropServices
Imports QualeVo.Download
Imports QualeVo.common

'**
'** Globales Objekt, das die einzelnen Module verbindet.
'**
Module DorviRenGlob
        Public gIsWorking As Boolean
        Private WithEvents m_oDwnldMng As DownloadManager
        Private WithEvents m_oEvntMng As common.BasicImageEvents
        Public oFlags As FlagField = New FlagField
        Private m_iIfCount As Integer
        Private m_oCaches As Dictionary(Of Integer, common.ImgDwnldCache) = New Dictionary(Of Integer, common.ImgDwnldCache)
        Private m_oAsyncCaches As Dictionary(Of Integer, common.AsyncCacheAccess) = New Dictionary(Of Integer, common.AsyncCacheAccess)
        Private m_oIfCountLock As New Threading.Mutex(False)

#Region "ServerOptions"
        ''' <summary>
        ''' These defaults hold until InitServerOptions runs. The two fields are overwritten
        ''' when an options source enables the new image server; otherwise the flag is set to
        ''' False and the URL keeps its previous value.
        ''' </summary>
        Private mUseNewImageServer As Boolean = True
        Private mNewImageServerURL As String = ""
        Private mUserId As Long = 0
        Private mSvrOptInitDone As Boolean = False
        Private mSvrOptLock As New Object
        Public Property UserId() As Long
            Set(value As Long)
                mUserId = value
                ' Makes the next read of UseNewImageServer or NewImageServerURL load the options
                ' again for the new user.
                mSvrOptInitDone = False
            End Set
            Get
                Return mUserId
            End Get
        End Property
        Public ReadOnly Property UseNewImageServer() As Boolean
            Get
                InitServerOptions()
                Return mUseNewImageServer
            End Get
        End Property

        Public ReadOnly Property NewImageServerURL() As String
            Get
                InitServerOptions()
                Return mNewImageServerURL
            End Get
        End Property

        Private Sub InitServerOptions()
            SyncLock mSvrOptLock
                If Not mSvrOptInitDone Then
                    ' Network options are read first. User options are read only when the network
                    ' options do not enable the new image server, so an enabling network setting
                    ' wins.
                    Dim oOptions As SipServerComm.ServerOptions = New SipServerComm.ServerNetworkOptions(UserId)
                    If oOptions.ValBool("UseNewImageServer") Then
                        mUseNewImageServer = oOptions.ValBool("UseNewImageServer")
                        mNewImageServerURL = oOptions.ValStr("PatDownloadURL")
                    Else
                        oOptions = New SipServerComm.ServerUserOptions(UserId)
                        If oOptions.ValBool("UseNewImageServer") Then
                            mUseNewImageServer = oOptions.ValBool("UseNewImageServer")
                            mNewImageServerURL = oOptions.ValStr("PatDownloadURL")
                        Else
                            mUseNewImageServer = False
                        End If
                    End If

                    ' Set even when neither source enabled the server, so the options are read
                    ' once per UserId assignment.
                    mSvrOptInitDone = True
                End If

            End SyncLock
        End Sub

#End Region


        '* Definition of interface events

        Public ReadOnly Property interfaceEvents() As ComInterfaceEvents
            Get
                If m_oEvntMng Is Nothing Then
                    m_oEvntMng = New ComInterfaceEvents
                End If
                Return m_oEvntMng
            End Get
        End Property
        '* Cache management

        Public Function AddCache(ByRef oCache As common.ImgDwnldCache) As Integer


            ' Only one cache is kept per connection id. A duplicate passed in is closed, the
            ' caller's ByRef variable is replaced by the registered cache, and that cache's
            ' existing key is returned.
            For Each elem In m_oCaches
                If elem.Value.getConnectionId = oCache.getConnectionId Then
                    oCache.Close()
                    oCache = elem.Value
                    Return elem.Key
                End If
            Next

            'cache not found, add it with a new key
            Dim iCacheKey As Integer
            Do
                ' Keys are random integers from 0 to 1000, because Rnd is below 1 and the product
                ' is rounded. Drawing repeats until the key is unused.
                iCacheKey = CInt(Math.Round(Rnd() * 1000, 0))
            Loop While m_oCaches.ContainsKey(iCacheKey)

            m_oCaches.Add(iCacheKey, oCache)
            Return iCacheKey 'return the new cache's key
        End Function

        ''' <summary>
        ''' Removes both the cache and its asynchronous wrapper but closes neither. Unknown ids are
        ''' ignored.
        ''' </summary>
        Public Sub DropCache(ByVal chid As Integer)
            If m_oCaches.ContainsKey(chid) Then
                m_oCaches.Remove(chid)
                If (m_oAsyncCaches.ContainsKey(chid)) Then
                    m_oAsyncCaches.Remove(chid)
                End If
            End If
        End Sub

        Public Sub cleanup()
            ' Cleared first. The download manager is then closed before the caches.
            gIsWorking = False
            closeDwnldMng()
            closeCaches()
            GC.Collect()
        End Sub

        Public Sub closeCaches()
            ' Wrappers are closed before the caches they wrap. Both dictionaries are replaced by
            ' empty ones, so ids handed out earlier no longer resolve.
            For Each c In m_oAsyncCaches.Values
                c.Close()
            Next
            m_oAsyncCaches = New Dictionary(Of Integer, common.AsyncCacheAccess)()
            For Each c In m_oCaches.Values
                c.Close()
            Next
            m_oCaches = New Dictionary(Of Integer, common.ImgDwnldCache)()
        End Sub

        Public Sub closeDwnldMng()
            If Not m_oDwnldMng Is Nothing Then
                m_oDwnldMng.Close()
                m_oDwnldMng = Nothing
                ' The event manager is closed only when a download manager existed; otherwise it
                ' stays open.
                If Not m_oEvntMng Is Nothing Then
                    m_oEvntMng.Close()
                    m_oEvntMng = Nothing
                End If
                GC.Collect()
            End If
        End Sub

        Public Function getCache(ByVal chid As Integer) As common.ImgDwnldCache
            Dim cachePtr As common.ImgDwnldCache = Nothing
            If m_oCaches Is Nothing Then
                Return Nothing
            End If
            If m_oCaches.TryGetValue(chid, cachePtr) Then
                Return cachePtr
            Else
                Return Nothing
            End If
        End Function

        Public Function getAsyncCache(ByVal chid As Integer) As common.AsyncCacheAccess
            Dim asyncCache As common.AsyncCacheAccess = Nothing
            ' Existing wrappers are returned after a lookup under the lock. A new wrapper is created
            ' only for an id registered through AddCache; other ids return Nothing.
            SyncLock m_oAsyncCaches
                If m_oAsyncCaches.TryGetValue(chid, asyncCache) Then
                    Return asyncCache
                End If
            End SyncLock

            Dim cache As common.ImgDwnldCache = getCache(chid)
            If cache Is Nothing Then
                Return Nothing
            End If

            Threading.Monitor.Enter(m_oAsyncCaches)
            ' Checked again under the lock so that two callers passing the first check create only
            ' one wrapper per id.
            If Not m_oAsyncCaches.TryGetValue(chid, asyncCache) Then
                asyncCache = New common.AsyncCacheAccess(cache)
                m_oAsyncCaches.Add(chid, asyncCache)
            End If
            Threading.Monitor.Exit(m_oAsyncCaches)
            Return asyncCache
        End Function

        ''' <summary>
        ''' Returns Nothing until dwnldManager has created the manager, and again after
        ''' closeDwnldMng.
        ''' </summary>
        ReadOnly Property oDwnldManager() As DownloadManager
            Get
                Return m_oDwnldMng
            End Get
        End Property


        ReadOnly Property dwnldManager() As DownloadManager
            Get
                ' Created on first access and shared. After closeDwnldMng, the next access creates
                ' a new manager.
                If m_oDwnldMng Is Nothing Then
                    m_oDwnldMng = New DownloadManager
                End If
                Return m_oDwnldMng
            End Get
        End Property


        '* Declare API-Functions
        Public Declare Function GlobalLock Lib "kernel32" (ByVal hMem As Integer) As Integer
        Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef pDst As IntPtr, ByRef pSrc As IntPtr, ByVal ByteLen As Integer)
        Public Declare Function GlobalUnlock Lib "kernel32" (ByVal hMem As Integer) As Integer
        Public Declare Function GlobalFree Lib "kernel32" (ByVal hMem As Integer) As Integer

        '* Typische Prioritäten für Lademodi nach Uhr
        Public Const PRIO_DE As Long = 1000
        Public Const PRIO_OPS As Long = 4000
        Public Const PRIO_IS As Long = 3000

End Module 'dorviRenGlob

    '**
    '** Enumeration von Bildtyp (als  Integer 1-5 )
    '**
    Module IsDefs

        Public Enum IImageTyp
            PGT_UNKNOWN = 0
            PGT_BIB = 1
            PGT_DSC = 2
            PGT_CLM = 3
            PGT_FIG = 4
            PGT_REP = 5
        End Enum

        '**
        '** Enumeration von Stati für Bild und DataCache (als Integer 1-99)
        '**
        ''' <summary>
        ''' Statuscodes für Bilder und Cache
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum IStatusCode
            OS_UNKNOWN = 0  '** I Don't know!
            OS_SERVERERROR = 1000
            OS_NOTFOUND = 1001
            OS_NOTFOUNDIA = 1002   ' Text lesbar, aber Bild auf IS nicht vorhanden
            ''' <summary>
            ''' PG_ and DC_ codes share the values 10 and 20, so PG_LOCALNA equals DC_LOCALNA and
            ''' PG_REQUESTED equals DC_REQUESTED when compared.
            ''' </summary>
            PG_AVAILABLE = 1  '** the picture is available in cache
            PG_LOCALNA = 10  '** the server told us, that this picture is not avail.
            PG_REQUESTED = 20  '** the server told us, we are currently working on thispicture
            DC_INITAVAIL = 3
            DC_COMPLETE = 7
            DC_LOCALNA = 10
            DC_REQUESTED = 20
            DC_QUERIED = 30
        End Enum

        '**
        '** Enumeration representing stati of items.
        '**
        Public Enum eLdStat
            UNHANDLED = 0   '** Item has NOT been taken care of so far.
            DONE_SUCCESS = 1   '** Item download was a success.
            DONE_CANCELED = 2   '** Item download was canceled.
            DONE_PAUSED = 4   '** Item download was paused. LEGACY.
            DONE_FAILED = 8   '** Item download ended unsuccessful.
            ''' <summary>
            ''' 15 is 1 or 2 or 4 or 8, covering the four DONE_ outcome bits.
            ''' </summary>
            DONE_FINISHSTATS = 15   '** Masks out first four bits.
            DONE_REMOVE = 16   '** Item may be removed from all lists.
            DONE_SUCCESS_LOAD = 32   '** A loading routine succeeded in download.

            LOADING_ANY = 64   '** In Transit
            ''' <summary>
            ''' 192 is 128 plus the LOADING_ANY bit 64, so a test for LOADING_ANY also matches it.
            ''' LOADING_DE (512 plus 64) and LOADING_IS (2048 plus 64) are built the same way.
            ''' </summary>
            LOADING_OPS = 192  '** In Transit to OpsServer
            DONE_OPS = 256  '** Ops Answer processed
            LOADING_DE = 576   '** In transit to DEServer
            DONE_DE = 1024  '** DE Answer processed

            LOADING_IS = 2112  '** In transit to ImageServer
            DONE_IS = 4096  '** IS Answer processed

            LOADING_IS_PREP = 8192
            DONE_IS_PREP = 16384
        End Enum

End Module 'IsDefs
