''' <summary>
''' Opens a help page. The server options hold its address under the key and the upper-cased UI
''' language, e.g. "G_Lnk_Help_TopApp_" with "en" reads the option "G_Lnk_Help_TopApp_EN".
''' </summary>
Public Class HelpLink

    Public Shared Sub OpenHelp(ByVal key As String)
        Dim url As String = ServerUserOptions.UserOptions.ValStr(key & LngSelect.LocalisationDb.SelectedLng.ToUpper)
        Try
            ' A failure to open the link is shown to the user and not rethrown.
            System.Diagnostics.Process.Start(url)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
