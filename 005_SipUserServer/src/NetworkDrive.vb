' Maps a UNC share to a drive letter and releases it through the ANSI WNet functions of mpr.dll.
' UncPath and DriveLetter, the letter without a colon, are set before MapDrive. UnMapDrive
' disconnects whatever letter is set at that time.
Imports System.Runtime.InteropServices

Public Class NetworkDrive
    ''' <summary>
    ''' Field order mirrors the Win32 NETRESOURCE structure that WNetAddConnection2 reads, and the
    ''' strings are marshaled as ANSI.
    ''' </summary>
    Public Structure NETRESOURCE
        Public dwScope As Integer       ' Set to 0
        Public dwType As Integer        ' Set to 1
        Public dwDisplayType As Integer ' Set to 0
        Public dwUsage As Integer       ' Set to 0
        Public lpLocalName As String
        Public lpRemoteName As String   ' Must be set beforehand
        Public lpComment As String      ' Set to 0
        Public lpProvider As String     ' Set to 0
    End Structure
    Public Const RESOURCETYPE_DISK As Long = &H1
    Public Const ForceDisconnect = 1
    Protected m_driveLetter As String
    Protected m_uncPath As String

    Public Property DriveLetter() As String
        Get
            Return m_driveLetter
        End Get
        Set(ByVal value As String)
            m_driveLetter = value
        End Set
    End Property

    Public Property UncPath() As String
        Get
            Return m_uncPath
        End Get
        Set(ByVal value As String)
            m_uncPath = value
        End Set
    End Property

    ''' <summary>
    ''' Passes a literal as the result argument, so the Win32 result code is lost; callers that need
    ''' it use the three-argument overload.
    ''' </summary>
    Public Function MapDrive(ByVal username As String, ByVal password As String) As Boolean
        Return MapDrive(username, password, 0)
    End Function

    Public Function MapDrive(ByVal username As String, ByVal password As String, ByRef outRetCode As Integer) As Boolean
        Dim nr As New NETRESOURCE ' create new NETRESOURCE

        nr.lpRemoteName = m_uncPath
        ' The colon is added here, so letter Z is mapped as Z:.
        nr.lpLocalName = m_driveLetter + ":"
        Dim usr As String = username
        Dim pw As String = password
        nr.dwType = RESOURCETYPE_DISK ' set type = Disk
        ' The password comes before the user name, matching the native signature. A nonzero return
        ' is a Win32 error code, handed back through outRetCode.
        Dim ret As Integer = WNetAddConnection2(nr, pw, usr, 0) 'assign the network drive
        ' ret will be 0 when connection successfull
        outRetCode = ret
        If ret = 0 Then
            Return True
        Else
            Return False
        End If

    End Function 'MapDrive

    Public Function UnMapDrive() As Boolean
        ' The force argument of 1 drops the connection even while files on it are open.
        Dim ret As Integer = WNetCancelConnection2(m_driveLetter + ":", 0, ForceDisconnect)
        If ret = 0 Then
            Return True
        Else
            Return False
        End If
    End Function 'UnMapDrive

    <DllImport("mpr.dll", EntryPoint:="WNetAddConnection2A", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Shared Function WNetAddConnection2(ByRef lpNetResource As NETRESOURCE, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpPassword As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpUserName As String, dwFlags As Integer) As Integer
    End Function

    <DllImport("mpr.dll", EntryPoint:="WNetCancelConnection2A", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Shared Function WNetCancelConnection2(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpName As String, dwFlags As Integer, fForce As Integer) As Integer
    End Function

End Class
