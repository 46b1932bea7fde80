''' <summary>
''' Time log of the calls to the local server object (SvrObjHatl): SetSvrObjHatlCallDuration takes
''' the duration of the last call, Wrte writes it with session and procNo to the server log.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class LocalSvrLog

    Private meCallDuration As TimeSpan = TimeSpan.Zero

    Public Sub SetSvrObjHatlCallDuration(ByVal callDuration As TimeSpan)
        meCallDuration = callDuration
    End Sub

    Public Sub Wrte(ByVal snId As Integer, ByVal procNo As Int64)
        Log.SvrLog.Wrte(CStr(snId) & ": procNo: " & CStr(procNo) & " SvrObjHatl call: " & CStr(CLng(meCallDuration.TotalMilliseconds)) & " ms", False)
    End Sub

End Class
