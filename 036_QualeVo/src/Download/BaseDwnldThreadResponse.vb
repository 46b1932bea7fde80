' Carries one load result (item, page, exception) from the load thread to the save thread's
' handleResponse.
Namespace Download
    Friend Class BaseDwnldThreadResponse : Inherits BaseThreadResponse
        Public oPat As LoadItem
        Public iPgNo As Integer
        Public oEx As LoadException
    End Class
End Namespace
