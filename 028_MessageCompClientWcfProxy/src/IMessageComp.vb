Namespace Global.MessageCompClient

    ''' <summary>
    ''' A connection that runs server processes: the message server over WCF or .NET Remoting, or
    ''' an in-process server such as SipUserServer's Itf. One call per request; the answer comes
    ''' back in a MessageCompResponse.
    ''' </summary>
    Public Interface IMessageComp

        Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse

        Property UserId As Integer

    End Interface

End Namespace
