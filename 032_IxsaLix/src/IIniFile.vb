''' <summary>
''' Reading and writing of one ini file, served by IniFile here and by a remote
''' instance over .NET Remoting (RemoteConfigFile).
''' </summary>
Public Interface IIniFile
    Function Load(fileName As String) As Boolean
    Function Save() As Boolean
    Function GetValue(sectionName As String, valueName As String, defaultValue As Long) As Long
    Function GetValue(sectionName As String, valueName As String, defaultValue As String) As String
    Function GetValue(valueName As String, defaultValue As Long) As Long
    Function GetValue(valueName As String, Optional defaultValue As String = "") As String
    Default Property ValStr(sectionName As String, valueName As String) As String
    Default Property ValStr(valueName As String) As String
    Property ValInt64(sectionName As String, valueName As String) As Long
    Property ValInt64(valueName As String) As Long
    Function GetAllText() As String
    Function SetAllText(contents As String) As Boolean
End Interface

''' <summary>
''' The remote manager (Tcp://host:port/RemoteConfigFile.nrc) that hands out ini readers:
''' CreateIniFileReader gives the url of a new IIniFile object, CloseIniFileReader frees it.
''' </summary>
Public Interface IRemoteConfigManager
    Function CreateIniFileReader(ByRef url As String) As Boolean
    Sub CloseIniFileReader(url As String)
End Interface
