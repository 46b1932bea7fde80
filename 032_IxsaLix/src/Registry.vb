' Reads and writes string settings under a per-application key below a fixed Software path in a
' chosen registry hive. Shared methods do the work and open and close a key on each call. An
' instance only remembers the hive and application name so that its default Setting property can
' forward to them. Overloads without an application name use the current process name, so each
' executable gets its own settings.
Imports Microsoft.Win32

Public Class Registry
    ''' <summary>
    ''' GetStartClass maps these values to the .NET hive roots; HKEY_CURRENT_USER is another name
    ''' for CURRENT_USER.
    ''' </summary>
    Enum Classes
        ROOT = 1
        CURRENT_USER = 2
        LOCAL_MACHINE = 3
        USERS = 4
        CURRENT_CONFIG = 5
        HKEY_CURRENT_USER = CURRENT_USER
    End Enum

    Private meClass As RegistryKey
    Private meClassType As Classes
    Private meApplicationName As String

    Sub New(ByVal startClassType As Classes, ByVal applicationName As String)
        meClassType = startClassType
        meClass = GetStartClass(meClassType)
        meApplicationName = applicationName
    End Sub

    Sub New(ByVal startClassType As Classes)
        meClassType = startClassType
        meClass = GetStartClass(meClassType)
        meApplicationName = GetProcessName()
    End Sub

    ''' <summary>
    ''' Reading a missing value returns "", and writing creates the settings key if needed.
    ''' </summary>
    Default Public Property Setting(ByVal key As String) As String
        Get
            Return GetSetting(meClassType, meApplicationName, key)
        End Get
        Set(ByVal value As String)
            SaveSetting(meClassType, meApplicationName, key, value)
        End Set
    End Property


    ''' <summary>
    ''' "15" gives 15 and "abc" gives 0. "1.5" passes IsNumeric but makes Convert.ToInt32 throw, as
    ''' does a number outside Int32 range; the exception is logged and the result is 0.
    ''' </summary>
    Public Shared Function GetSettingNum(ByVal startClassType As Classes, ByVal key As String) As Long
        Try

            Dim settingValue As String = GetSetting(startClassType, GetProcessName(), key)
            If (IsNumeric(settingValue)) Then
                Return Convert.ToInt32(settingValue)
            Else
                Return 0
            End If
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            Return 0
        End Try
    End Function

    Public Shared Function GetSetting(ByVal startClassType As Classes, ByVal key As String) As String
        Return GetSetting(startClassType, GetProcessName(), key)
    End Function
    ''' <summary>
    ''' Settings live under a fixed Software path plus the application name. A read opens the key
    ''' read-only and creates none, so it needs no write access; a missing key reads as "".
    ''' </summary>
    Public Shared Function GetSetting(ByVal startClassType As Classes, ByVal applicationName As String, ByVal key As String) As String
        Dim settingsKey As String = "Software\ValteTor\Settings\" & applicationName

        Dim startClass As RegistryKey = GetStartClass(startClassType)

        Dim cKey As RegistryKey = startClass.OpenSubKey(settingsKey)
        If cKey Is Nothing Then Return ""

        ' CStr turns a non-string registry value into text, and a missing value gives Nothing,
        ' which becomes "" below.
        Dim value As String = CStr(cKey.GetValue(key))
        cKey.Close()
        If value Is Nothing Then value = ""

        Return value
    End Function


    Public Shared Sub SaveSetting(ByVal startClassType As Classes, ByVal key As String, ByVal value As String)
        SaveSetting(startClassType, GetProcessName(), key, value)
    End Sub

    Public Shared Sub SaveSetting(ByVal startClassType As Classes, ByVal applicationName As String, ByVal key As String, ByVal value As String)
        Dim settingsKey As String = "Software\ValteTor\Settings\" & applicationName

        Dim startClass As RegistryKey = GetStartClass(startClassType)

        ' The settings key is opened writable or created here, so the first save needs no prior
        ' setup but does need write access to the hive.
        Dim cKey As RegistryKey = OpenSubKey(startClass, settingsKey)

        cKey.SetValue(key, value)
        cKey.Close()
    End Sub

    Public Shared Function OpenSubKey(ByVal startClass As RegistryKey, ByVal keyName As String) As RegistryKey
        Dim cKey As RegistryKey = Nothing

        ' The presence test opens and closes a read-only handle before the writable open or the
        ' create.
        If KeyExists(startClass, keyName) Then
            cKey = startClass.OpenSubKey(keyName, True)
        Else
            cKey = startClass.CreateSubKey(keyName)

        End If

        Return cKey
    End Function

    Private Shared Function KeyExists(ByVal startClass As RegistryKey, ByVal keyName As String) As Boolean
        Dim result As Boolean = False

        Dim cKey As RegistryKey = startClass.OpenSubKey(keyName)

        If (cKey Is Nothing) Then
            result = False
        Else
            result = True
            cKey.Close()
        End If

        Return result
    End Function

    ''' <summary>
    ''' An enum value with no case returns Nothing, and the caller then throws on its first use of
    ''' the key.
    ''' </summary>
    Private Shared Function GetStartClass(ByVal startClassType As Classes) As RegistryKey
        Dim startClass As RegistryKey = Nothing
        Select Case startClassType
            Case Classes.ROOT
                startClass = Microsoft.Win32.Registry.ClassesRoot
            Case Classes.CURRENT_USER
                startClass = Microsoft.Win32.Registry.CurrentUser
            Case Classes.LOCAL_MACHINE
                startClass = Microsoft.Win32.Registry.LocalMachine
            Case Classes.USERS
                startClass = Microsoft.Win32.Registry.Users
            Case Classes.CURRENT_CONFIG
                startClass = Microsoft.Win32.Registry.CurrentConfig
        End Select
        Return startClass
    End Function

    Private Shared Function GetProcessName() As String
        GetProcessName = System.Diagnostics.Process.GetCurrentProcess().ProcessName
    End Function

End Class
