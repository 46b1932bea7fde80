Imports System.Runtime.InteropServices
Imports System.Text

Namespace Common

  ''' <summary>
  ''' Wraps the kernel32 ini-file functions for one file, whose path is fixed at construction. Every
  ''' read and write through this instance goes to that path.
  ''' </summary>
  Friend Class PrivateProfileString

    ''' <summary>
    ''' accesses a windows like ini file
    ''' </summary>

    <DllImport("kernel32.dll", EntryPoint:="GetPrivateProfileString", SetLastError:=True)>
    Private Shared Function GetPrivateProfileString(lpAppName As String, lpKeyName As String, lpDefault As String, lpReturnedString As StringBuilder, nSize As Integer, lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' WritePrivateProfileString returns nonzero on success. The setValue overloads discard that
    ''' result, so a failed write goes unnoticed.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="WritePrivateProfileString", SetLastError:=True)>
    Private Shared Function WritePrivateProfileString(lpAppName As String, lpKeyName As String, lpString As String, lpFileName As String) As Integer
    End Function

    Private m_sPath As String
    ''' <summary>
    ''' When true, getValueStr reports a key that is present but empty as the caller's default
    ''' instead of as an empty string.
    ''' </summary>
    Private m_bTreatEmptyAsDefault As Boolean

    Public Sub New(sPath As String)
      m_sPath = sPath
    End Sub

    Public Property treatEmptyAsDefault() As Boolean
      Get
        Return m_bTreatEmptyAsDefault
      End Get
      Set(value As Boolean)
        m_bTreatEmptyAsDefault = value
      End Set
    End Property

    Public Function getValueStr(sApp As String, sEntry As String, sDefault As String) As String

      '--- prepare some var
      Dim lSize As Integer = 255
      Dim sb As New StringBuilder(lSize)
      ' This sentinel is passed to the API as its default, so a missing key can be told apart from
      ' a stored value. A value stored literally as "#DEF#" is also reported as the caller's
      ' default.
      Dim sDef As String = "#DEF#"
      Dim lRet As Integer

      '--- do call
      lRet = GetPrivateProfileString(sApp, sEntry, sDef, sb, lSize, m_sPath)
      ' A return of lSize-1 means the value may have been truncated, so the buffer is doubled and
      ' the read repeated: 255, 510, 1020 and so on. A value of exactly 254 characters causes one
      ' extra read.
      Do While lRet = lSize - 1
        lSize = lSize * 2
        sb = New StringBuilder(lSize)
        lRet = GetPrivateProfileString(sApp, sEntry, sDef, sb, lSize, m_sPath)
      Loop

      Dim s As String = sb.ToString()
      If s = sDef Then
        Return sDefault
      End If

      '--- finally must recognized string evaluate as returned and default reversed?
      If m_bTreatEmptyAsDefault = True And s.Length = 0 Then
        ' An empty value yields sDefault only when treatEmptyAsDefault is set. Otherwise "" is
        ' returned as stored.
        Return sDefault
      End If

      Return s
    End Function

    Public Function getValueBool(sApp As String, sEntry As String, bDefault As Boolean) As Boolean
      Dim sDefault As String
      If bDefault = True Then
        sDefault = "true"
      Else
        sDefault = "false"
      End If

      ' The comparison is case-sensitive. A missing key returns the text form of bDefault, but a
      ' stored "True" or "1" reads as False.
      If getValueStr(sApp, sEntry, sDefault) = "true" Then
        Return True
      Else
        Return False
      End If
    End Function

    Public Function getValueNum(sApp As String, sEntry As String, lDefault As Integer) As Integer

      Dim lRet As Integer
      Dim s As String = getValueStr(sApp, sEntry, lDefault.ToString)
      ' Text that is not an integer or lies outside the Integer range, such as "12abc", falls back
      ' to lDefault.
      If Integer.TryParse(s, lRet) Then
        Return lRet
      Else
        Return lDefault
      End If
    End Function

    Public Overloads Sub setValue(sApp As String, sEntry As String, sValue As String)
      WritePrivateProfileString(sApp, sEntry, sValue, m_sPath)
    End Sub

    Public Overloads Sub setValue(sApp As String, sEntry As String, bValue As Boolean)
      ' Writes the same "true"/"false" spelling that getValueBool accepts.
      setValue(sApp, sEntry, IIf(bValue, "true", "false"))
    End Sub

    ''' <summary>
    ''' A Long is written as decimal text. getValueNum parses an Integer, so a value beyond Integer
    ''' range reads back as the default.
    ''' </summary>
    Public Overloads Sub setValue(sApp As String, sEntry As String, lValue As Long)
      setValue(sApp, sEntry, lValue.ToString)
    End Sub

  End Class
End Namespace
