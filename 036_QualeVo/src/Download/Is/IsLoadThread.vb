' Runs one image-server page request on a pool thread. sendGetPageData stores the item table and
' starts the thread. THREAD_send downloads through the pool's shared IsCommunicator and posts the
' same table back. THREAD_respond then hands it to the pool, which raises sendGetPageDataReturn.
Namespace Download.Is

    Friend Class IsLoadThread
        Inherits BaseThread

        Private m_oPats As Hashtable


        Public Sub sendGetPageData(ByVal oPats As Hashtable)
            m_oPats = oPats
            Run_()
        End Sub


        Protected Overrides Sub THREAD_send()
            'send the message to the server
            Dim oRsp As Object
            Dim oExc As LoadException = Nothing
            Dim oTls As iNavTools = New iNavTools
            Dim oTp As IsLoadThreadPool

            oTp = m_oThreadPool

            ' Both the pool and its communicator must be set before a request can run.
            If oTp Is Nothing Then oTls.ThrowException("IS Instance not set!")
            If oTp.IsInstance Is Nothing Then oTls.ThrowException("IS Instance not set!")

            oTp.IsInstance.downloadFromServer(m_oPats, oExc)

            ' After a failed request the communicator re-establishes whether the server is
            ' reachable, and only then is the response posted.
            If oExc.num = LoadException.ERR_REQUESTFAILED Then
                oTp.IsInstance.regainServerStatus()
            End If

            oRsp = New IsLoadThreadResponse
            oRsp.opats = m_oPats

            postResponseData(oRsp)
        End Sub



        Protected Overrides Sub THREAD_respond(ByVal oData As BaseThreadResponse)
            Dim oRsp As IsLoadThreadResponse

            oRsp = oData

            If oRsp.oThreadPool Is Nothing Then
                'Killed
            Else
                Dim oTp As IsLoadThreadPool = oRsp.oThreadPool
                oTp.call_sendGetPageDataReturn(oRsp.oPats)
            End If

        End Sub

    End Class

End Namespace
