''' <summary>
''' Server access shared by the analysis parts: SvrTopClassification.GetClasses asks the server for
''' the top IPC/CPC classes.
''' </summary>
Public Module clsDatabaseAccess

    Public ReadOnly SvrTopClassification As New SpecificClasses.Analyse.ServerTopClassification

End Module
