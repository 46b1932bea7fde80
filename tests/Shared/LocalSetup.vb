''' <summary>
''' What the VB test projects that run the client on this machine set up alike (linked from
''' tests/Shared): the client's data folder and free ports on 127.0.0.1.
''' </summary>
Module LocalSetup

    ''' <summary>
    ''' Sets the registry value DataPath, where the options component (INavOptions.Interface) reads
    ''' the data folder, and returns the value it had; Nothing removes it again.
    ''' </summary>
    Public Function SetDataPath(ByVal path As Object) As Object
        Const keyName As String = "Software\ValteTor\InventionNavigator"
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName)
        SetDataPath = key.GetValue("DataPath")
        If path IsNot Nothing Then key.SetValue("DataPath", path) Else key.DeleteValue("DataPath", False)
        Dim isEmpty As Boolean = key.ValueCount = 0 AndAlso key.SubKeyCount = 0
        key.Close()
        If isEmpty Then Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(keyName, False)
    End Function

    Public Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

End Module
