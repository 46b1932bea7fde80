''' <summary>
''' Thin wrapper whose Start and Close call StartService and CloseService.
''' </summary>
Public Class ServiceItf
    Public Sub Start()
        StartService()
    End Sub

    Public Sub Close()
        CloseService()
    End Sub
End Class
