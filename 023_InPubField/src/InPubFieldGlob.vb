' Exposes one shared User object that any code in the project can reach.
Imports IxsaLix.Types

Module InPubFieldGlob
    Public user As New IxsaLix.Types.User
End Module
