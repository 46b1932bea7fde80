' Stands in for the maker's web site as the client reaches it: the HTTP proxy that the client's
' config.ini names ([Client] ProxyName, ProxyPort), through which the client fetches its status file
' (.../download/inav/downMsg.txt). The status file says "msg:" (no server message, keep the server
' address); every other address is not found.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class StatusProxy

    Private Const StatusFile As String = "/downMsg.txt"
    Private Const NoMessage As String = "msg:"
    Private meListener As TcpListener
    Private meAddress As String

    Public ReadOnly Property Address() As String
        Get
            Return meAddress
        End Get
    End Property

    Public Shared Function Start(ByVal proxyName As String, ByVal proxyPort As Integer) As StatusProxy
        Dim prx As New StatusProxy()
        prx.meListener = New TcpListener(Dns.GetHostAddresses(proxyName)(0), proxyPort)
        prx.meListener.Start()
        prx.meAddress = proxyName & ":" & proxyPort.ToString
        Dim thrd As New System.Threading.Thread(AddressOf prx.Serve)
        thrd.IsBackground = True
        thrd.Start()
        Return prx
    End Function

    ''' <summary>
    ''' Answers one request after the other until the listener is stopped.
    ''' </summary>
    Private Sub Serve()
        Try
            While True
                Using client As TcpClient = meListener.AcceptTcpClient()
                    Try
                        Answer(client.GetStream())
                    Catch ex As Exception
                    End Try
                End Using
            End While
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>
    ''' The request line names the whole address (GET http://host/path HTTP/1.1), as a client sends
    ''' it to a proxy, or only the path.
    ''' </summary>
    Private Sub Answer(ByVal strm As NetworkStream)
        strm.ReadTimeout = 10000
        Dim reader As New IO.StreamReader(strm, Encoding.ASCII)
        Dim requestLine() As String = reader.ReadLine().Split(" "c)
        While reader.ReadLine() <> ""
        End While

        Dim path As String = requestLine(1)
        Dim url As Uri = Nothing
        If Uri.TryCreate(path, UriKind.Absolute, url) Then path = url.AbsolutePath
        Dim reply As String
        If requestLine(0) = "GET" AndAlso path.EndsWith(StatusFile) Then
            reply = "HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/plain" & vbCrLf & "Content-Length: " & NoMessage.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & NoMessage
        Else
            reply = "HTTP/1.1 404 Not Found" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
        End If
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(reply)
        strm.Write(bytes, 0, bytes.Length)
    End Sub

    Public Sub [Stop]()
        meListener.Stop()
    End Sub

End Class
