Imports Microsoft.Win32
Imports System
Public Class FileAssociation
    Public Shared Sub Associate(ByVal extension As String, _
                                ByVal description As String, _
                                ByVal exePath As String)
        Try
            Dim regKey1, regKey2 As RegistryKey
            Dim classesRoot As RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            regKey2 = classesRoot.OpenSubKey(extension, False)
            ' Only an extension that is not yet registered is set up; an existing association is
            ' left untouched.
            If (regKey2 Is Nothing) Then
                'if extension is not registered
                regKey2 = classesRoot.CreateSubKey(extension)
                regKey2.CreateSubKey(description).CreateSubKey("ShellNew")


                regKey2.SetValue("", description)
                regKey1 = classesRoot.CreateSubKey(description)
                regKey1.CreateSubKey("DefaultIcon").SetValue("", exePath + ",0")
                Dim subKey As RegistryKey
                subKey = regKey1.CreateSubKey("shell")
                subKey.SetValue("", "open")
                subKey = subKey.CreateSubKey("open")
                subKey.SetValue("", "&Open")
                subKey = subKey.CreateSubKey("command")
                ' Quoting both the program and %1 keeps paths with spaces as single arguments.
                subKey.SetValue("", """" & exePath & """ ""%1""")
            End If
        Catch error_ As Exception
            ' Errors are reported, not rethrown, so callers cannot tell whether the keys were
            ' written.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(error_)
        End Try
    End Sub 'Associate
End Class
