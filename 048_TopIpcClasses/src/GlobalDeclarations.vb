' Holds the user, owner window and IpcDataManager that Itf assigns and that other classes read
' through Glob.
Imports IxsaLix.Data

Public Class GlobalDeclarations
    Public User As IxsaLix.Types.User
    Public IpcData As IpcDataManager
    Public Own As IWin32Window
End Class
