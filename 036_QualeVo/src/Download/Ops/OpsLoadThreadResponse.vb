Namespace Download.Ops
''' <summary>
''' For inquiries bOut stays Nothing; for retrievals sOut stays empty.
''' </summary>
Friend Class OpsLoadThreadResponse
    Inherits BaseSepDwnldThreadResponse

    ' die eigentlichen Ausgabedaten kommen in die Base-Klasse
    Public sOut As String ' string resp, here DocumentIdResponse
    Public bOut() As Byte   ' Bytestream, here http-response (image data)

End Class
End Namespace
