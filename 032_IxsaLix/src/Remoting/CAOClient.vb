Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting.Channels

Namespace Remoting

Public MustInherit Class CAOClient
    Protected meRemObj As Object = Nothing
    Protected mePort As Integer = 0
    Protected meObjectName As String = ""
    Protected meServerAddress As String = ""
    Protected meRemObjType As Type = Nothing
    Private Shared meSharedChannel As TcpClientChannel = Nothing
    ''' <summary>
    ''' The lock stops two threads making their first call at once from both registering a channel.
    ''' </summary>
    Private Shared ReadOnly meChannelLock As New Object()

    Public Sub New(ByVal inPort As Integer, ByVal inObjName As String, ByVal inServerAddress As String, ByVal inItfType As Type)
        mePort = inPort
        meObjectName = inObjName
        meServerAddress = inServerAddress
        meRemObjType = inItfType

    End Sub

    Public Shared Function GetConnection(ByVal port As Integer, ByVal objName As String, ByVal inServerAddress As String,
                                         ByVal itfType As Type, ByRef success As Boolean) As Object
        Try
            Dim channel As TcpClientChannel = Nothing

            ' The client channel is registered once and shared by all connections. It is named by the
            ' current millisecond (0–999); a name that is already registered makes RegisterChannel
            ' throw, which ends in success = False.
            SyncLock meChannelLock
                If meSharedChannel Is Nothing Then
                    channel = New TcpClientChannel("CHNL" & DateTime.Now.Millisecond.ToString(), Nothing)
                    ChannelServices.RegisterChannel(channel, False)
                    meSharedChannel = channel
                End If
            End SyncLock

            ' GetObject only builds a proxy and does not contact the server, so success means a
            ' proxy exists. An unreachable server shows up on the first remote call.
            Dim obj = Activator.GetObject(itfType, "Tcp://" & inServerAddress & ":" & port.ToString & "/" & objName)
            success = True

            Return obj

        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            success = False
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Drops the current proxy and fetches a new one; on failure meRemObj is left Nothing and False
    ''' is returned.
    ''' </summary>
    Public Function UpdateConnection() As Boolean
        Dim res = False
        meRemObj = Nothing
        meRemObj = GetConnection(mePort, meObjectName, meServerAddress, meRemObjType, res)

        Return res
    End Function

    Protected Function ValidateConnection() As Boolean
        ' Any proxy already held counts as valid, without checking the server.
        If meRemObj IsNot Nothing Then Return True

        Return UpdateConnection()
    End Function


End Class

End Namespace
