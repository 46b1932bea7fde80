Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the central server's stand-in on 127.0.0.1 (free WCF and Remoting ports) and points
''' the client's config.ini at it. The client's web checks (its status file) go through the proxy
''' that config.ini names, which is the stand-in too and answers "msg:" (no server message), so no
''' call leaves the machine. While the tests run, a watcher answers the client's dialogs (error
''' messages, message boxes) with Cancel, as a user would, and keeps their texts.
''' </summary>
Public Class CentralServerFixture
    Implements IDisposable

    ' The client's data folder: a folder beside the test assembly.
    Private ReadOnly oldDataPath As Object = SetDataPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iNavData"))
    Public ReadOnly Tools As New MsgCompClient.Tools
    Public ReadOnly ConfigPath As String = Tools.GetConfigPath
    Public ReadOnly WcfPort As Integer = FreePort()
    Public ReadOnly RemotingPort As Integer = FreePort()
    Public ReadOnly ProxyPort As Integer = FreePort()
    Private server As Process
    Public ReadOnly DialogTexts As New List(Of String)
    Private ReadOnly watcher As System.Threading.Thread
    Private stopWatching As Boolean = False

    Public Sub New()
        If IO.File.Exists(ConfigPath) Then IO.File.Delete(ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "Hostname", "127.0.0.1", ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "WcfPort", WcfPort, ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "Port", RemotingPort, ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "ProxyName", "127.0.0.1", ConfigPath)
        Tools.SetIniVal("config.ini", "Client", "ProxyPort", ProxyPort, ConfigPath)
        Call New MsgCompClient.MySettings().ClearSettings()
        MsgCompClient.Session.snStr = ""
        StartServer()

        watcher = New System.Threading.Thread(AddressOf CloseDialogs)
        watcher.IsBackground = True
        watcher.Start()
    End Sub

    ''' <summary>
    ''' Runs the stand-in as its own program on the config.ini of the client, and waits until it
    ''' listens.
    ''' </summary>
    Public Sub StartServer()
        Dim info As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CentralServer.exe") & """ """ & ConfigPath & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        server = Process.Start(info)
        Dim line As String = server.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.Contains("listening") Then Throw New InvalidOperationException("The central server stand-in did not start: " & line)
    End Sub

    Public Sub StopServer()
        server.Kill()
        server.WaitForExit()
    End Sub

    Private Sub CloseDialogs()
        While Not stopWatching
            Try
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If f.IsHandleCreated AndAlso f.Visible Then
                        Dim dlg As Form = f
                        SyncLock DialogTexts
                            DialogTexts.Add(dlg.Text & ": " & String.Join(" ", dlg.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                        End SyncLock
                        dlg.BeginInvoke(New MethodInvoker(Sub() dlg.Close()))
                    End If
                Next
            Catch ex As Exception
            End Try
            System.Threading.Thread.Sleep(200)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        stopWatching = True
        StopServer()
        SetDataPath(oldDataPath)
    End Sub

End Class

<CollectionDefinition("CentralServer")>
Public Class CentralServerCollection
    Implements ICollectionFixture(Of CentralServerFixture)
End Class
