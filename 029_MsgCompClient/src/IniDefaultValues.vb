''' <summary>
''' Supplies string fallback values for INI keys: retry counts and waits for several fetches, server
''' addresses and ports, connection-reset settings and a test timeout. Each getter returns a
''' constant literal. Callers such as ConfigManager pass these as the default argument to GetIniVal.
''' Both address getters return the same host. ComVisible(False) hides the class from COM.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class IniDefaultValues

    Public Function GetTries2getSnStr() As String
        Return "2"
    End Function

    Public Function GetTime2getSnStr() As String
        Return "3"
    End Function

    Public Function GetTries2getPubKey() As String
        Return "3"
    End Function

    Public Function GetTime2getPubKey() As String
        Return "2"
    End Function

    Public Function GetTries2getMessage() As String
        Return "3"
    End Function

    Public Function GetTime2getMessage() As String
        Return "20"
    End Function

    Public Function GetSvrAdr() As String
        Return "www.messagehub.example"
    End Function

    Public Function GetWCFSvrAdr() As String
        Return "www.messagehub.example"
    End Function

    Public Function GetPortNmbr() As String
        Return "80"
    End Function

    Public Function GetWCFPortNmbr() As String
        Return "443"
    End Function

    Public Function GetResetConnection() As String
        Return "0"
    End Function

    Public Function GetResetConnectionTime() As String
        Return "0"
    End Function

    Public Function GetTestConTimeout() As String
        Return "15"
    End Function
End Class
