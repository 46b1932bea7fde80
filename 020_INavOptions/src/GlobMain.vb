''' <summary>
''' Module members are shared process-wide, so every caller that locks this gets the same object.
''' </summary>
Module GlobMain
    ''' <summary>
    ''' lock all reads and writes to the INI file to avoid collisions, since
    ''' &InavDir&\users\*.mdb is not watched for changes
    ''' </summary>
    Public IOLockObject As New Object

End Module
