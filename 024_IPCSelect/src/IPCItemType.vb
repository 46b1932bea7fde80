''' <summary>
''' Kind of a classification entry. Bit flags: an entry carries the sum of the flags of its data
''' columns (isIpc, isEcla, isIco, isCPC), see FileIPCData.GetIPCType.
''' </summary>
<Flags()> Public Enum IPCItemType
    NONE = 0
    IPC = 1
    ECLA = 2
    Ico = 4
    CPC = 8
    ''' <summary>An entry that is both IPC and CPC.</summary>
    CpcAndIpc = IPC Or CPC
    ''' <summary>An ECLA-only entry (ECLA subdivision).</summary>
    Eclasigs = ECLA
    ''' <summary>A CPC-only entry: the classification list beside the IPC list.</summary>
    Classification = CPC
End Enum
