Imports System.Windows.Forms
Imports IxsaLix.Diagnostics

Namespace Controls
Public Class DropDownListForSmartBox
    Inherits SipContextMenu
    Sub New()
        Try

            ' This is a bug fix for the first time the DropDownList
            ' Is shown the first item is highlighted even though the
            ' through code the second item is selected.  This seems
            ' to create a handle before it is shown to fix the problem.
            Me.CreateHandle()

            Me.ShowImageMargin = False


        Catch ex As Exception
            ErrorReporting.ReportError(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Windows routes the keys typed while the list is shown to the list's window and gives them
    ''' back once it is hidden. Mono hands them to PreProcessMessage only, drops them, and leaves
    ''' them with the list until it is dismissed. So a key-down the base leaves goes on to wndProc
    ''' (a Backspace as the key-up it waits for), and a list that the key hid is dismissed (Escape).
    ''' </summary>
    Public Overrides Function PreProcessMessage(ByRef msg As Message) As Boolean
        Dim done As Boolean = MyBase.PreProcessMessage(msg)
        If done Or msg.Msg <> 256 Then Return done
        If msg.WParam = 8 Then msg.Msg = 257
        wndProc(msg)
        If Not Visible Then ProcessDialogKey(Keys.Escape)
        Return True
    End Function

    ''' <summary>
    ''' Windows opens no list without items (its Opening starts cancelled); Mono opens an empty
    ''' one, which then takes the keys.
    ''' </summary>
    Protected Overrides Sub OnOpening(ByVal e As System.ComponentModel.CancelEventArgs)
        e.Cancel = (Items.Count = 0)
        MyBase.OnOpening(e)
    End Sub

    Public Event BackSpaceDown()
    Public Event WndProcKeyDown(ByVal m As Message)
    ''' <summary>
    ''' 256 is WM_KEYDOWN and 257 is WM_KEYUP. Key-downs are reported before the base sees them. A
    ''' Backspace (wParam 8) key-up raises BackSpaceDown and is never passed to the base.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Protected Overrides Sub wndProc(ByRef m As Message)

        If m.WParam = 8 And m.msg = 257 Then

            RaiseEvent BackSpaceDown()
        ElseIf m.msg = 256 Then

            RaiseEvent WndProcKeyDown(m)
            MyBase.wndProc(m)
        Else

            MyBase.wndProc(m)
        End If

    End Sub

End Class

End Namespace
