' Holds process-wide state: Glob with server, options and localised text lookup, and the single
' SegmentTree instance every view model binds to.
Imports IxsaLix.Initialisation
Imports LicenceInfo
Imports INavOptions
Imports System.Threading

Module GlobModule
    Public Glob As New GlobalDeclarations
    Public WithEvents GlobSegmentTree As New SegmentTree

    Public ReadOnly Property Test As SynchronizationContext
        Get
            Return SynchronizationContext.Current
        End Get
    End Property

End Module
Public Class GlobalDeclarations
    Public RefreshMutex As New Mutex
    Public Server As SipServerComm.ExtendedInterface
    Public Options As SipServerComm.ServerUserOptions
    Public LocalOptions As ExtendedInterface
    Public User As New IxsaLix.Types.User(-99, "<none>")
    Public SearchArea As Object = Nothing

    ''' <summary>
    ''' Default property, so Glob(id) returns localised text.
    ''' </summary>
    Default Public ReadOnly Property Language(id As Long) As String
        Get
            Return LngSelect.LocalisationDb.GetLng(id)
        End Get
    End Property
End Class
