' Holds counts for published, granted, dead and utility legal statuses.
Namespace Types.Analise
Public Class LegalStatusEntry
    Public Published As Int64
    Public Granted As Int64
    Public Dead As Int64
    Public Utility As Int64
End Class
End Namespace
