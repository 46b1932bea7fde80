' Keeps the client's INI configuration and provides small string helpers. GetConfigPath chooses
' where config.ini lives: beside the executable, or under the data folder that GetInavDataPath
' reads from a COM component. GetIniVal and SetIniVal first create that file through CreateIniFile
' if it is missing, then read or rewrite one value with the IxsaLix INI classes. ComprssStrng and
' DecomprssStrng are a matched pair built on a length-prefixed, Base64-encoded GZip format.
' IsIpAdr strips an address prefix from its argument in place.
#Region " Imports "

Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Environment
Imports System.Security.Cryptography


Imports IxsaLix
Imports IxsaLix.Types
#End Region

<Runtime.InteropServices.ComVisible(False)> Public Class Tools

#Region " Methode 'CreateIniFile' "

    ''' <summary>
    ''' Writes a fresh [Client] section. Server address, ports and retry settings come from
    ''' IniDefaultValues, the switches are fixed text, and the proxy and internal-server keys are
    ''' left blank. FileMode.CreateNew throws if the file already exists, which is why GetIniVal and
    ''' SetIniVal check File.Exists first.
    ''' </summary>
    Public Sub CreateIniFile(ByVal fileName As String)

        Dim defVal As New IniDefaultValues
        ' Drops the last 10 characters, the length of "config.ini", to get the folder. For
        ' "D:\Data\MsgComp\config.ini" this gives "D:\Data\MsgComp\", so fileName must end in a
        ' 10-character name like the one GetConfigPath builds.
        Dim path As String = fileName.Substring(0, fileName.Length - 10)

        If Not System.IO.Directory.Exists(path) Then
            System.IO.Directory.CreateDirectory(path)
        End If

        Using fstream As FileStream = New FileStream(fileName, FileMode.CreateNew, FileAccess.Write)
            Using str As StreamWriter = New StreamWriter(fstream, Encoding.ASCII)

                str.WriteLine("[Client]")
                str.WriteLine("Hostname=" + defVal.GetSvrAdr())
                str.WriteLine("Port=" + defVal.GetPortNmbr().ToString())
                str.WriteLine("WcfPort=" + defVal.GetWCFPortNmbr().ToString())

                str.WriteLine("")
                str.WriteLine("forceUsingWcf=n")
                str.WriteLine("forceUsingRemoting=n")
                str.WriteLine("useRemotingIfWcfFails=y")
                str.WriteLine("useLocalSvrObjHatl=n")
                str.WriteLine("LocalSvrObjHatlTimeout=60")
                str.WriteLine("")
                str.WriteLine("TestConTimeout=60")
                str.WriteLine("")
                str.WriteLine("resetConnection=0")
                str.WriteLine("resetConnectionSek=0")
                str.WriteLine("")
                str.WriteLine("Session request tries=" + defVal.GetTries2getSnStr())
                str.WriteLine("Session request waiting time(sec.)=" + defVal.GetTime2getSnStr())
                str.WriteLine("Public Key request tries=" + defVal.GetTries2getPubKey())
                str.WriteLine("Public Key request waiting time(sec.)=" + defVal.GetTime2getPubKey())
                str.WriteLine("Message request tries=" + defVal.GetTries2getMessage())
                str.WriteLine("Message request waiting time(sec.)=" + defVal.GetTime2getMessage())
                str.WriteLine("")
                str.WriteLine("log=n")
                str.WriteLine("")
                str.WriteLine("ProxyName=")
                str.WriteLine("ProxyPort=")
                str.WriteLine("username=")
                str.WriteLine("password=")
                str.WriteLine("")
                str.WriteLine("")
                str.WriteLine("HostnameIntern=")
                str.WriteLine("PortIntern=")
                str.WriteLine("internProcNos=")
                str.WriteLine("(use , as seperator)")

                str.Close()

            End Using

            fstream.Close()

        End Using

    End Sub

#End Region

#Region "Ini-Funktionen "

#Region " Methode 'GetConfigPath' "

    ''' <summary>
    ''' Portable installs always use config.ini beside the executable. Otherwise the MsgComp
    ''' subfolder of the data path is used, with a fallback to the startup folder when
    ''' GetInavDataPath returns an empty string, which it does on any failure.
    ''' </summary>
    Public Function GetConfigPath() As String

        If LicenceInfo.LicenceInfo.IsPortable = True Then
            Return Application.StartupPath + "\config.ini"
        Else
            Dim appDtPth As String = GetInavDataPath()

            If appDtPth = "" Then
                Return Application.StartupPath + "\config.ini"
            Else
                Return appDtPth + "\MsgComp\config.ini"
            End If
        End If

    End Function

#End Region

#Region " Methode 'GetINIValue' "

    Public Function GetIniVal(ByVal fileNme As String, _
                              ByVal section As String, _
                              ByVal keyword As String, _
                              ByVal defaultVal As String, _
                              ByVal path As String) As String

        Try

            If File.Exists(path) = False Then
                CreateIniFile(path)
            End If

            Dim reader As IxsaLix.IniSection = IxsaLix.IniFile.Open(path).CreateSection(section)
            Dim numVal As IxsaLix.IniValueLong = Nothing
            Dim iniVal As String = reader.ValStr(keyword)
            ' A value stored as a number, which is how the Integer overload of SetIniVal writes
            ' it, is read through IniValueLong and its decimal text replaces the string read
            ' above.
            If reader.TryGetValObj(keyword, numVal) Then iniVal = numVal.Value.ToString

            ' Blank or whitespace-only values yield defaultVal rather than an empty string.
            If iniVal.Trim() = "" Or iniVal = vbNullString Then
                Return defaultVal
            Else
                Return iniVal
            End If

        Catch ex As Exception
            ' Any failure, including one while creating the file, returns vbNullString instead of
            ' defaultVal.
            Return vbNullString
        End Try

    End Function

#End Region

#Region " Methode 'SetINIValue' "

    Public Function SetIniVal(ByVal fileNme As String, _
                              ByVal section As String, _
                              ByVal keyword As String, _
                              ByVal val As String, _
                              ByVal path As String) As Boolean
        Try

            If File.Exists(path) = False Then
                CreateIniFile(path)
            End If

            Dim reader As IxsaLix.IniFile = IxsaLix.IniFile.Open(path)

            ' The old value is removed before the new one is created, then the whole file is saved
            ' and the result of Save is returned; any exception gives False.
            reader.DeleteValue(section, keyword)
            reader.CreateValue(section, keyword, val)
            Return reader.Save()

        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function SetIniVal(ByVal fileNme As String, _
                              ByVal section As String, _
                              ByVal keyword As String, _
                              ByVal val As Integer, _
                              ByVal path As String) As Boolean
        Try

            If File.Exists(path) = False Then
                CreateIniFile(path)
            End If

            Dim reader As IxsaLix.IniFile = IxsaLix.IniFile.Open(path)

            reader.DeleteValue(section, keyword)
            ' Stored as a Long value object, which GetIniVal reads back through TryGetValObj.
            reader.CreateValue(section, keyword, CLng(val))
            Return reader.Save()

        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

#Region " Methode 'GetInavDataPath' "

    ''' <summary>
    ''' Creates the COM object late-bound by its ProgID; the data path is read from retVal, which is
    ''' passed to GetDataPath by reference.
    ''' </summary>
    Public Function GetInavDataPath() As String

        Dim retVal As String = ""

        Try
            Dim options As Object = CreateObject("iNavOptions.Interface")
            options.GetDataPath(retVal)
        Catch ex As Exception
            ' Failure is logged and yields an empty string, which GetConfigPath takes as the cue
            ' to use the startup folder.
            Log.SvrLog.Wrte("GetInavDataPath failed: " + ex.Message + vbNewLine + "darf nicht die Portable Version sein", False)
            Return ""
        End Try

        Return retVal

    End Function

#End Region

#End Region

#Region "Zip/UnZip "

    ''' <summary>
    ''' Before Base64, the layout is four bytes holding the UTF-8 byte count of text in
    ''' BitConverter's byte order, then the GZip data. For "abc" the count is 3, so on a
    ''' little-endian machine the buffer starts 03 00 00 00.
    ''' </summary>
    Public Function ComprssStrng(ByVal text As String) As String

        Dim buffer As Byte() = Encoding.UTF8.GetBytes(text)
        Dim memoryStream As New MemoryStream()

        ' leaveOpen is True so that disposing the GZip stream, which writes its final block,
        ' leaves memoryStream readable for the copy below.
        Using gZipStream As New System.IO.Compression.GZipStream(memoryStream, System.IO.Compression.CompressionMode.Compress, True)
            gZipStream.Write(buffer, 0, buffer.Length)
        End Using

        memoryStream.Position = 0

        Dim compressedData As Byte() = New Byte(CInt(memoryStream.Length - 1)) {}
        memoryStream.Read(compressedData, 0, compressedData.Length)

        Dim gZipBuffer As Byte() = New Byte(compressedData.Length + 4 - 1) {}
        System.Buffer.BlockCopy(compressedData, 0, gZipBuffer, 4, compressedData.Length)
        System.Buffer.BlockCopy(BitConverter.GetBytes(buffer.Length), 0, gZipBuffer, 0, 4)

        Return Convert.ToBase64String(gZipBuffer)

    End Function

    Public Function DecomprssStrng(ByVal compressedText As String) As String

        Dim gZipBuffer As Byte() = Convert.FromBase64String(compressedText)

        Using memoryStream As New MemoryStream()

            ' The stored length sizes the output buffer; a length of 0 gives an empty array and an
            ' empty string.
            Dim dataLength As Int32 = BitConverter.ToInt32(gZipBuffer, 0)

            Const LENGTH_PREFIX_SIZE As Integer = 4

            memoryStream.Write(gZipBuffer, LENGTH_PREFIX_SIZE, gZipBuffer.Length - LENGTH_PREFIX_SIZE)

            Dim buffer As Byte() = New Byte(dataLength - 1) {}

            memoryStream.Position = 0

            Using gZipStream As New System.IO.Compression.GZipStream(memoryStream, System.IO.Compression.CompressionMode.Decompress)
                Dim totalRead As Integer = 0
                Dim bytesRead As Integer
                ' Read may return fewer bytes than requested, so reading repeats until the buffer
                ' is full or Read returns 0. If the data ends early, the rest of the buffer stays
                ' zero bytes.
                Do
                    bytesRead = gZipStream.Read(buffer, totalRead, buffer.Length - totalRead)
                    totalRead += bytesRead
                Loop While bytesRead > 0 AndAlso totalRead < buffer.Length
            End Using

            Return Encoding.UTF8.GetString(buffer)

        End Using

    End Function

#End Region

    Public Function IsIpAdr(ByRef val As String) As Boolean

        If val.StartsWith("ip:") Then
            val = val.Substring(3, val.Length - 3).Trim
            Return True
        End If

        If val.StartsWith("msg:") Then
            val = val.Substring(4, val.Length - 4).Trim
        End If

        Return False

    End Function

End Class
