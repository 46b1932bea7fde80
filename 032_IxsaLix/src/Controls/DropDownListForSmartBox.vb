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
