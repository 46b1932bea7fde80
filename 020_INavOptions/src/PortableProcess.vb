''' <summary>
''' Asks the user whether to restart to apply changes, in German when the interface language is DE
''' and in English otherwise. On Yes, Restart launches INavPortable.exe from the application's
''' startup folder without waiting, then kills the current process, so nothing after Restart runs. A
''' missing executable shows a message and leaves the process running; any other failure is reported
''' and shown.
''' </summary>
Public Class PortableProcess


    Public Sub Restart()
        If Not NeedRestart() Then
            Return
        End If

        Try
            Dim curProcess As Process = Process.GetCurrentProcess
            If Not System.IO.File.Exists(Application.StartupPath & "\INavPortable.exe") Then
                MsgBox("unable to restart: " & Application.StartupPath & "\INavPortable.exe  not found!")
                Return
            End If
            Shell(Application.StartupPath & "\INavPortable.exe", AppWinStyle.NormalFocus, False)

            curProcess.Kill()
        Catch exep As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(exep)
            MsgBox("restart failed: " & exep.Message)
        End Try

    End Sub

    Private Function NeedRestart() As Boolean
        Dim dlg As New IxsaLix.Forms.DialogBox
        Dim dlgtxt As String = "restart?"
        If ExtendedInterface.Default.Language.ToUpper.Trim = "DE" Then
            dlgtxt = "Um die Änderungen zu übernehmen, muss der Invention Navigator Portable neu gestartet werden." & Environment.NewLine & Environment.NewLine & "Wollen Sie jetzt neu starten?"
        Else
            dlgtxt = "To apply changes, the Invention Navigator Portable must be restarted." & Environment.NewLine & Environment.NewLine & "Do you want to restart now?"
        End If
        dlg.ShowYesNo(dlgtxt, "SIP")
        If dlg.ClickedButton Is dlg.Buttons.Yes Then
            Return True
        End If
        Return False
    End Function

End Class
