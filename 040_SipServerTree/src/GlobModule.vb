' Keeps process-wide state in one shared GlobalDeclarations instance: server connection, server
' and local options, current user and search area, all set by the Itf constructor.
Imports IxsaLix.Types
Imports IxsaLix.Data
Imports SipServerComm

Public Class GlobalDeclarations

    Public RefreshMutex As New Threading.Mutex
    ' Zugriff auf Server
    Public Server As ExtendedInterface

    Public Options As ServerUserOptions
    Public LocalOptions As INavOptions.ExtendedInterface

    Public User As New User(-99, "<none>")

    Public SearchArea = Nothing
   
End Class

Friend Module GlobModule

    Public Glob As New GlobalDeclarations

End Module
