''' <summary>
''' Search location kinds, which CreateSearchObject sets from typ and from ids above 999999.
''' </summary>
Public Enum SearchLocationType
    local = 1
    glob = 2
    server = 3
End Enum
