''' <summary>
''' The options component that other parts create by name (CreateObject("iNavOptions.Interface")):
''' the data, program, temporary and constant folders, the options of the options database and the
''' language, read through ExtendedInterface and SimpleInterface.
''' </summary>
''' <remarks></remarks>
Public Class [Interface]

    ''' <summary>
    ''' The user's data folder (registry value DataPath); False when none is set.
    ''' </summary>
    Public Function GetDataPath(ByRef dataPath As String) As Boolean
        dataPath = ExtendedInterface.Default.AppDataPath
        Return dataPath.Length > 0
    End Function

    ''' <summary>
    ''' The install folder (registry value Path); False when none is set.
    ''' </summary>
    Public Function GetAppPath(ByRef appPath As String) As Boolean
        appPath = ExtendedInterface.Default.InavInstallPath
        Return appPath.Length > 0
    End Function

    Public Function GetTempPath(ByRef tempPath As String) As Boolean
        tempPath = ExtendedInterface.Default.TempPath
        Return tempPath.Length > 0
    End Function

    Public Function GetConstPath(ByRef constPath As String) As Boolean
        constPath = ExtendedInterface.Default.ConstPath
        Return constPath.Length > 0
    End Function

    ''' <summary>
    ''' The cSearch database as the cSrchPath option names it; the two arguments are not read.
    ''' </summary>
    Public Function GetCSrchPath(ByVal inPath As String, ByVal inFile As String) As String
        Return ExtendedInterface.Default.SearchDbPath
    End Function

    ''' <summary>
    ''' The applicant database as the assPath options name it; the iNav database path is taken
    ''' from the init values, not from the argument.
    ''' </summary>
    Public Function GetAssPath(ByVal inInavDbPath As String) As String
        Return ExtendedInterface.Default.ApplicantPath
    End Function

    Public ReadOnly Property isOracle() As Boolean
        Get
            Return ExtendedInterface.Default.OraDbActive
        End Get
    End Property

    ''' <summary>
    ''' The two-letter code of the user interface language, e.g. "en".
    ''' </summary>
    Public Function getLanguage() As String
        Return ExtendedInterface.Default.Language
    End Function

    Public Function GetOptNum(ByVal optName As String) As Long
        Return SimpleInterface.Default.OptionNum(optName)
    End Function

    Public Sub SetOptNum(ByVal optName As String, ByVal value As Long)
        SimpleInterface.Default.OptionNum(optName) = value
    End Sub

    Public Function GetOptBool(ByVal optName As String) As Boolean
        Return SimpleInterface.Default.OptionBool(optName)
    End Function

    Public Sub SetOptBool(ByVal optName As String, ByVal value As Boolean)
        SimpleInterface.Default.OptionBool(optName) = value
    End Sub

    Public Function GetOptStr(ByVal optName As String) As String
        Return SimpleInterface.Default.OptionText(optName)
    End Function

End Class
