' Registers a file extension with the shell under the classes root so that the given executable
' opens such files. Registration happens only when the extension key is absent. It then creates a
' file-type key named by the description, the extension's default value pointing at that key, a
' DefaultIcon entry, and a shell\open\command entry that passes the file as "%1". An extension
' that is already registered is left untouched, and any failure goes to the error log.
Imports Microsoft.Win32
Imports System
Public Class FileAssociation
    Public Shared Sub Associate(ByVal extension As String, _
                                ByVal description As String, _
                                ByVal exePath As String)
        Try
            Dim fileTypeKey, extensionKey As RegistryKey
            Dim classesRoot As RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            extensionKey = classesRoot.OpenSubKey(extension, False)
            If (extensionKey Is Nothing) Then
                'if extension is not registered
                extensionKey = classesRoot.CreateSubKey(extension)
                ' A ShellNew subkey below the extension's type entry lets the shell offer this
                ' type in its New menu.
                Dim descriptionKey As RegistryKey = extensionKey.CreateSubKey(description)
                descriptionKey.CreateSubKey("ShellNew").Close()
                descriptionKey.Close()


                extensionKey.SetValue("", description)
                fileTypeKey = classesRoot.CreateSubKey(description)
                Dim iconKey As RegistryKey = fileTypeKey.CreateSubKey("DefaultIcon")
                ' ",0" selects the first icon resource inside the executable.
                iconKey.SetValue("", exePath + ",0")
                iconKey.Close()
                Dim subKey As RegistryKey
                subKey = fileTypeKey.CreateSubKey("shell")
                subKey.SetValue("", "open")
                Dim openKey As RegistryKey = subKey.CreateSubKey("open")
                ' Each parent key is closed once its child exists, and subKey is reused as the
                ' handle for the current level.
                subKey.Close()
                subKey = openKey
                subKey.SetValue("", "&Open")
                Dim commandKey As RegistryKey = subKey.CreateSubKey("command")
                subKey.Close()
                subKey = commandKey
                ' Quoting both parts keeps paths with spaces intact, e.g. "C:\App\x.exe" "%1".
                subKey.SetValue("", """" & exePath & """ ""%1""")
                subKey.Close()
                fileTypeKey.Close()
            End If
            extensionKey.Close()
        Catch error_ As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(error_)
        End Try
    End Sub 'Associate
End Class
