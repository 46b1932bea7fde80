' Runs one DeHttpRequest on a pool thread: sendRequest stores it and starts the thread,
' THREAD_send does the blocking send and posts a response, and THREAD_respond hands that response
' to the owning pool's event.
Namespace Download.De
    Friend Class DeDwnldThread
        Inherits BaseThread

        Private m_oReq As DeHttpRequest

        ''' <summary>
        ''' Returns False without starting anything when the request or its pat is missing, so the
        ''' thread body can rely on both being set.
        ''' </summary>
        Public Function sendRequest(ByVal oReq As DeHttpRequest) As Boolean
            If oReq Is Nothing Then Return False
            If oReq.pat Is Nothing Then Return False

            m_oReq = oReq
            Run_()
            Return True
        End Function

        Protected Overrides Sub THREAD_send()
            m_oReq.sendSync()
            Dim oData As Object = New DeDwnldThreadResponse()
            oData.oPat = m_oReq.pat
            oData.oReq = m_oReq
            postResponseData(oData)
        End Sub

        Protected Overrides Sub THREAD_respond(ByVal oData As BaseThreadResponse)
            Dim r As DeDwnldThreadResponse = DirectCast(oData, DeDwnldThreadResponse)
            If r.oThreadPool Is Nothing Then Return

            Dim oAPool As DeDwnldThreadPool = DirectCast(r.oThreadPool, DeDwnldThreadPool)
            oAPool.raise_gotResponse(r.oReq.reqTyp, DirectCast(r.oPat, DeLoadItem), r.oReq)
        End Sub

    End Class
End Namespace
