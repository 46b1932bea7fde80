''' <summary>
''' Writes the data file byte by byte: values are appended at the end, and positions written
''' before can be overwritten later (see FileIPCData, "create file").
''' </summary>
Public Class FileByteStream
    Private meStream As IO.FileStream = Nothing

    Public Sub New(ByVal inPath As String)
        meStream = New IO.FileStream(inPath, IO.FileMode.Create, IO.FileAccess.ReadWrite)
    End Sub

    Public ReadOnly Property Length() As Long
        Get
            Return meStream.Length
        End Get
    End Property

    Public Sub Append(ByVal b() As Byte)
        meStream.Position = meStream.Length
        meStream.Write(b, 0, b.Length)
    End Sub

    Public Sub SetValue(ByVal pos As Long, ByVal b() As Byte)
        meStream.Position = pos
        meStream.Write(b, 0, b.Length)
        meStream.Position = meStream.Length
    End Sub

    Public Sub Close()
        meStream.Close()
    End Sub
End Class
