Option Explicit On
Option Strict On

Imports System
Imports System.ServiceModel
Imports System.ServiceModel.Description

Public Class WCF
    ''' <summary>
    ''' Builds a new binding on each call, with message, array and string limits at Int32.MaxValue,
    ''' open and receive waits unbounded, and sends capped at five minutes.
    ''' </summary>
    Public Shared Function GetHTTPBinding() As WSHttpBinding
        Dim binding As New WSHttpBinding()
        binding.TransactionFlow = False
        binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
        ' With SecurityMode.None no security is applied, so the Windows credential type set above
        ' does not take effect.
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
