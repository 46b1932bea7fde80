Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' An HTTP proxy on this machine (127.0.0.1, a free port) for the client's web requests: answers
''' every request with 200 and "msg:", what the status files (downMsg.txt) hold when the server has
''' no message. The VB test projects link this file (tests/Shared).
''' </summary>
Public Class TestHttpProxy
    Implements IDisposable

    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Public ReadOnly Port As Integer

    Public Sub New()
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim th As New Threading.Thread(AddressOf Serve)
        th.IsBackground = True
        th.Start()
    End Sub

    Private Sub Serve()
        Try
            While True
                Using client As TcpClient = listener.AcceptTcpClient()
                    Dim strm As NetworkStream = client.GetStream()
                    Dim reader As New IO.StreamReader(strm)
                    While reader.ReadLine() <> ""
                    End While
                    Dim reply As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 4" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & "msg:")
                    strm.Write(reply, 0, reply.Length)
                End Using
            End While
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub

End Class
