' Stands in for the central message server (the maker's, absent). Start:
'   MONO_IOMAP=all mono CentralServer.exe [path of config.ini]
' (default: config.ini in the current folder; [Client] Hostname, WcfPort, Port, and ProxyName,
' ProxyPort for the status file); it serves until the process is ended.
Module Program

    Sub Main(ByVal args() As String)
        Dim configIni As String = "config.ini"
        If args.Length > 0 Then configIni = args(0)
        Dim svr As Server = Server.Start(configIni)
        Dim proxyAddress As String = ""
        If svr.ProxyAddress <> "" Then proxyAddress = ", status file proxy at " & svr.ProxyAddress
        Console.WriteLine("Central server stand-in listening at " & svr.Address & proxyAddress)
        System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite)
    End Sub

End Module
