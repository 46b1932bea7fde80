' Creates OPS load threads at below-normal priority and hands each one the endpoint stored at
' creation time. It then re-raises every thread's result as one RequestReturn event for the owner.
Namespace Download.Ops
Friend Class OpsLoadThreadPool
    Inherits BaseThreadPool

    Public Event RequestReturn(ByRef oRsp As OpsLoadThreadResponse, ByRef oex As OpsException)

    Private m_sSoapEndPoint As String = ""


    Public Sub New()
        priority = Threading.ThreadPriority.BelowNormal
    End Sub

    Protected Overrides Function createThread() As BaseThread
        Dim loThread As New OpsLoadThread
        loThread.OverrideSoapEndPoint(m_sSoapEndPoint)
        Return loThread
    End Function

    ' Anwender kann Endpoint individualisieren
    Public Sub OverrideSoapEndPoint(ByRef value As String)
        ' Nothing is stored as an empty string; threads already created keep the value they
        ' received.
        If value Is Nothing Then
            m_sSoapEndPoint = ""
        Else
            m_sSoapEndPoint = value
        End If
    End Sub

    Public Function getFreeThread() As OpsLoadThread
        Return Me.getFreeThreadBase()
    End Function

    Public Sub call_RequestReturn(ByRef oRsp As _
        OpsLoadThreadResponse, ByRef oex As OpsException)
        RaiseEvent RequestReturn(oRsp, oex)
    End Sub
End Class
End Namespace
