Imports Microsoft.Win32

''' <summary>
''' interface to the registry
''' </summary>
''' <remarks></remarks>
Public Class Registry

    ''' <summary>
    ''' return the version number as string
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInavVersionStr() As String
        Return GetValue(Microsoft.Win32.Registry.LocalMachine, "Version")
    End Function

    ''' <summary>
    ''' returns the path of the install file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInavInstallPath() As String
        Return GetValue(Microsoft.Win32.Registry.LocalMachine, "Path")
    End Function

    ''' <summary>
    ''' returns the path of the data path
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAppDataPath() As String
        Return GetValue(Microsoft.Win32.Registry.CurrentUser, "DataPath")
    End Function

    ''' <summary>
    ''' returns the value of valName in the invention navigator registry key in the given top key
    ''' </summary>
    ''' <param name="topRegKey"></param>
    ''' <param name="valName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetValue(ByVal topRegKey As RegistryKey, ByVal valName As String) As String
        Dim parKey As RegistryKey = Nothing
        Dim retVal As String = ""
        If OpenInavRegistryKey(topRegKey, parKey) Then
            retVal = parKey.GetValue(valName, "").ToString
        End If
        Return retVal
    End Function    

    ''' <summary>
    ''' opens the InventionNavigator registry key as child key 
    ''' </summary>
    ''' <param name="parKey">access > read</param>
    ''' <param name="outkey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OpenInavRegistryKey(ByVal parKey As RegistryKey, ByRef outkey As RegistryKey) As Boolean
        Dim retKey As RegistryKey = parKey
        Try
            retKey = retKey.OpenSubKey("Software", False)
            If retKey Is Nothing Then Return False

            retKey = retKey.OpenSubKey("ValteTor", False)
            If retKey Is Nothing Then Return False

            retKey = retKey.OpenSubKey("InventionNavigator", False)
            If retKey Is Nothing Then Return False

            outkey = retKey
            Return True
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function    

    ''' <summary>
    ''' returns the version number as number
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInavVersionNum() As String
        Dim verStr As String = GetInavVersionStr()
        Dim verNum As String = ""
        Dim verVal As Long = 0

        Dim verChar() As Char = verStr.ToCharArray()
        Dim verFound As Long = 0

        For c As Integer = 0 To verChar.Length - 1
            If verChar(c).ToString = "." Then
                Dim toAdd As String = New String(verChar, CInt(verFound), CInt(c - verFound))
                If toAdd.Length = 1 Then toAdd = "0" + toAdd
                verNum = verNum + toAdd
                verFound = c + 1
            End If
        Next

        If verFound < verChar.Length Then
            Dim toAdd As String = New String(verChar, CInt(verFound), CInt(verChar.Length - verFound))
            If toAdd.Length = 1 Then toAdd = "0" + toAdd
            verNum = verNum + toAdd
        End If

        If IsNumeric(verNum) Then
            verVal = Convert.ToInt32(verNum)
        End If

        Return CStr(verVal)
    End Function
End Class
