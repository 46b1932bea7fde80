' Supplies below-normal-priority DeDwnldThread workers and passes on their finished requests as
' the gotResponse event.
Namespace Download.De
    Friend Class DeDwnldThreadPool
        Inherits BaseThreadPool

        Public Event gotResponse(ByVal lTyp As DeHttpRequest.eDeReqTyp, ByVal oReq As DeHttpRequest)

        Public Sub New()
            MyBase.New()

            priority = System.Threading.ThreadPriority.BelowNormal
        End Sub

        Protected Overrides Function createThread() As BaseThread
            Dim oAT As New DeDwnldThread()

            Return oAT
        End Function


        ''' <summary>
        ''' The cast holds because createThread only produces DeDwnldThread.
        ''' </summary>
        Public Function getFreeThread() As DeDwnldThread
            Return DirectCast(getFreeThreadBase(), DeDwnldThread)
        End Function

        ''' <summary>
        ''' oPat is accepted but not passed on; listeners get only the request type and the request.
        ''' </summary>
        Public Sub raise_gotResponse(ByVal lTyp As DeHttpRequest.eDeReqTyp, ByVal oPat As DeLoadItem, ByVal oReq As DeHttpRequest)
            RaiseEvent gotResponse(lTyp, oReq)
        End Sub


    End Class
End Namespace
