Imports System.ServiceModel

Namespace WCF
    ''' <summary>
    ''' The binding shared by the WCF services and their clients: plain HTTP without security, with
    ''' the size limits raised to the maximum and no open or receive timeout.
    ''' </summary>
    Public Class Tools
        Public Shared Function GetHTTPBinding() As WSHttpBinding
            Dim binding As New WSHttpBinding()
            binding.TransactionFlow = False
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
            binding.Security.Mode = SecurityMode.None
            binding.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
            binding.ReaderQuotas.MaxArrayLength = Int32.MaxValue
            binding.MaxReceivedMessageSize = Int32.MaxValue
            binding.OpenTimeout = System.TimeSpan.MaxValue
            binding.ReceiveTimeout = System.TimeSpan.MaxValue
            binding.SendTimeout = TimeSpan.FromMinutes(5)

            Return binding
        End Function
    End Class

    ''' <summary>
    ''' Hosts one WCF service at http://host:port/name with the binding from Tools, as the clients
    ''' address it (e.g. "http://server:80/MsgCompWCFSvc").
    ''' </summary>
    Public Class Server
        Private meHost As ServiceHost = Nothing

        ''' <summary>
        ''' Returns False and the reason in message when the service cannot be opened.
        ''' </summary>
        Public Function Start(ByVal contractType As Type, ByVal implementationType As Type, ByVal port As Integer, ByVal name As String, ByRef message As String) As Boolean
            Try
                Dim baseAddress As New Uri("http://localhost:" & port.ToString & "/" & name)
                meHost = New ServiceHost(implementationType, baseAddress)
                meHost.AddServiceEndpoint(contractType, Tools.GetHTTPBinding(), "")
                meHost.Open()
                message = ""
                Return True
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
                message = ex.Message
                If meHost IsNot Nothing Then meHost.Abort()
                meHost = Nothing
                Return False
            End Try
        End Function

        Public Sub Close()
            If meHost IsNot Nothing Then
                If meHost.State = CommunicationState.Opened Then
                    meHost.Close()
                Else
                    meHost.Abort()
                End If
                meHost = Nothing
            End If
        End Sub
    End Class
End Namespace
