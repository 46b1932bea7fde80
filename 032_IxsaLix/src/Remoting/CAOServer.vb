Imports System
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting

Namespace Remoting
Public Class CAOServer

  Public Shared Sub RegisterServer(ByVal port As Integer, ByVal objName As String, ByVal classType As Type)
    Dim c As New TcpServerChannel(port)
    ChannelServices.RegisterChannel(c, False)
    ' Singleton mode makes every client call on objName share one server-side classType instance,
    ' and the channel registered above listens for these calls on port.
    RemotingConfiguration.RegisterWellKnownServiceType(classType, objName, WellKnownObjectMode.Singleton)
  End Sub

End Class

End Namespace
