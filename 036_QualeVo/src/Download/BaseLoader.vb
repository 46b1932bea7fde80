Namespace Download
    ''' <summary>
    ''' Describes the base of the asynchronic download of a PATENT_OBJ 
    ''' from the database.
    '''
    ''' This base class is used for Source and Printmode
    ''' </summary>
    ''' <remarks></remarks>
    Friend MustInherit Class BaseLoader
        ''' <summary>
        ''' Set once in the constructor and cleared by Close. Every exception path below uses it, so
        ''' handleException must not run after Close.
        ''' </summary>
        Protected m_oDwnld As BaseLoadingDownload
        ''' <summary>
        ''' Overridable count of maximal tries before failing
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overridable ReadOnly Property maxRetries() As Integer
            Get
                ' A document or page is finalized as failed once its Tries reaches this value.
                ' With the default of 3, the third try that fails ends it.
                Return 3
            End Get
        End Property
        Public Overridable Function getServerStatus() As BaseLoader.tServerStatus
            Return Nothing
        End Function

        Public Class tServerStatus
            Public bOnline As Boolean
            Public lResponseTime As Integer
            Public dLastTry As DateTime
        End Class
        ''' <summary>
        ''' The routine to start the loadervirtual, asyncronous download
        ''' </summary>
        ''' <remarks></remarks>
        Public MustOverride Sub StartLoading()
        Public Enum eExHandleRet
            GOOD
            BAD
            NOTHANDLED
        End Enum

        ''' <summary>
        ''' Basic overridable Exception handling.
        ''' </summary>
        ''' <param name="oex"></param>
        ''' <returns>GOOD, if the download can go on
        ''' BAD, if the download has failed but the next download can start
        ''' NOTHANDLED, if the exception was not handled</returns>
        ''' <remarks></remarks>
        Protected Overridable Function handleException( _
            ByRef oex As LoadException) _
        As eExHandleRet
            ' Maps a load failure to GOOD, BAD or NOTHANDLED. GOOD and BAD mark the exception as
            ' reported. Any handled result, and every exit before the closing check, leaves it
            ' marked as reported.
            Dim rc As eExHandleRet = eExHandleRet.NOTHANDLED
            If oex Is Nothing Then oex = New LoadException()
            ' An exception that was already handled returns GOOD at once, so the same document is
            ' not finalized twice.
            If oex.wasReported Then Return eExHandleRet.GOOD

            ' Check if exception is handled
            If oex Is Nothing Then
                rc = eExHandleRet.GOOD

            Else
                Select Case oex.num

                    Case LoadException.ERR_NONE
                        ' NOTHING, cancel and go on
                        rc = eExHandleRet.GOOD

                    ' A missing document is not retried. It fails at once, provided the exception
                    ' names a document.
                    Case LoadException.ERR_REQUESTEDDOCNOTFOUND
                        ' The data is not found, no retry. - Go on.
                        If oex.pat Is Nothing = False Then
                            m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                        End If
                        rc = eExHandleRet.BAD
                    Case LoadException.ERR_REQUESTEDPAGENOTFOUND
                        ' Critical Error on data, no retry. - Go on.
                        If oex.pat Is Nothing = False Then
                            If oex.isPageLoad Then

                                ' This branch uses "greater than" where the others use "at least".
                                ' With 3 retries, a page fails here only when Tries is 4 or more.
                                ' Below that, the page is released so it can be requested again.
                                If oex.pat.pg(oex.pgno).Tries > maxRetries Then
                                    m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                                Else
                                    oex.pat.pg(oex.pgno).Loading = False
                                End If


                            Else
                                m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                            End If
                        End If
                        rc = eExHandleRet.BAD
                    Case LoadException.LD_ERROR_CRYPTO
                        ' A Crypto Error happens. These either mean that the decryption 
                        ' key (most times this is the issuing country) is not present
                        ' in the Downloaders properties, or the data read is local data.
                        ' 
                        ' -> Prompt a Message box with alternative options.
                        Dim oTools As New IsTools
                        oTools.Log(oex.Message)

                        ' Check if MaxTries is reached. If yes, give "No" just like
                        ' "Cancel"
                        If oex.isPageLoad Then
                            ' Retry limits are checked before the prompt. The user is asked only
                            ' while the document or page is still below maxRetries.
                            If oex.pat.pg(oex.pgno).Tries >= maxRetries Then
                                m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                                oex.wasReported = True
                                Return eExHandleRet.BAD
                            End If
                        Else
                            If oex.pat Is Nothing Then
                                m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                                oex.wasReported = True
                                Return eExHandleRet.BAD

                            Else
                                If oex.pat.Tries >= maxRetries Then
                                    m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                                    oex.wasReported = True
                                    Return eExHandleRet.BAD

                                End If
                            End If
                        End If

                        ' Cancel aborts all loading. No frees only this document or page. Retry
                        ' finalizes the document as failed. Any other answer leaves rc as
                        ' NOTHANDLED.
                        Select Case Common.MessageBox.MBox("Decryption fehlgeschlagen", Common.MessageBox.SipmboxStyle.vbYesNoCancel)
                            Case Common.MessageBox.SipmboxStyle.vbCancel
                                ' Break the Load
                                m_oDwnld.raise_AbortLoading()
                                oex.wasReported = True
                                Return eExHandleRet.BAD
                            ' Clearing Loading lets the loader pick the item up again on a later
                            ' pass.
                            Case Common.MessageBox.SipmboxStyle.vbNo
                                ' Only cancel the Load, but try another
                                If oex.isPageLoad Then
                                    oex.pat.pg(oex.pgno).Loading = False
                                Else
                                    oex.pat.Loading = False
                                End If
                                oex.wasReported = True
                                Return eExHandleRet.BAD
                            Case Common.MessageBox.SipmboxStyle.vbRetry
                                ' Try the actual page again
                                m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                                oex.wasReported = True
                                Return eExHandleRet.BAD
                            Case Else
                                ' NOTHING, cancel and go on
                        End Select

                    ' Any other error number is retried silently until maxRetries. The result
                    ' stays NOTHANDLED, so the exception is not marked as reported.
                    Case Else

                        ' Check if MaxTries is reached. If yes, cancel the load.
                        If oex.isPageLoad Then
                            If oex.pat.pg(oex.pgno).Tries >= maxRetries Then
                                m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                                oex.wasReported = True
                                Return eExHandleRet.BAD
                            End If
                        Else
                            If oex.pat.Tries >= maxRetries Then
                                m_oDwnld.finalizeDocument(oex.pat, DownloadManager.eLoadFinished.LF_FAILED)
                                oex.wasReported = True
                                Return eExHandleRet.BAD

                            End If
                        End If
                        ' No Message Box anymore, because that does not happen in the
                        ' background. Do a simple retry

                        ' Now check if the page has to be loaded again or the 
                        ' entire patent
                        If oex.isPageLoad Then
                            oex.pat.pg(oex.pgno).Loading = False
                        Else
                            oex.pat.Loading = False
                        End If
                End Select
            End If
            ' Only GOOD and BAD reach this marking. A retry from the default branch leaves
            ' wasReported False.
            If rc <> eExHandleRet.NOTHANDLED Then
                If oex Is Nothing Then oex = New LoadException
                oex.wasReported = True
            End If
            Return rc
        End Function
        Protected Overridable Function pgNeeded(ByRef opat As LoadItem, ByRef lpg As Integer) As Boolean
            ' pgRequested is converted to Boolean, so any non-zero value counts as needed.
            Return CBool(opat.pgRequested(lpg))
        End Function
        Public Overridable Sub saveDoc( _
            ByRef opat As LoadItem)
            m_oDwnld.saveDoc(opat)
        End Sub
        Public Overridable Sub savePage( _
            ByRef opat As LoadItem, _
            ByRef lpg As Integer)
            m_oDwnld.savePage(opat, lpg)
        End Sub
        ''' <summary>
        ''' The check catches a Nothing argument. A BaseDownload that is not a BaseLoadingDownload
        ''' already fails in the CType.
        ''' </summary>
        Public Sub New(ByVal oDwnld As BaseDownload)
            m_oDwnld = CType(oDwnld, BaseLoadingDownload)
            If m_oDwnld Is Nothing Then
                Dim oTools As New iNavTools
                oTools.ThrowException("BaseLoader: oDwnld reference is not set!")
            End If
        End Sub
        Public Overridable Sub Close()
            ' Close drops the download reference.
            m_oDwnld = Nothing
        End Sub
        ''' <summary>
        ''' Describes if the Loader is active. Loaders will be deactivated if they
        ''' can not serve the desired download type (e.g. Image download for Printmode)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private m_bIsActive As Boolean = True
        Public ReadOnly Property isActive() As Boolean
            Get
                Return m_bIsActive
            End Get
        End Property
        ''' <summary>
        ''' Test Routine to determine of something is loading (Shutdown Blocker)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property isLoading() As Boolean

    End Class

End Namespace
