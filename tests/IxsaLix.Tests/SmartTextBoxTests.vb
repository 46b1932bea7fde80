Imports IxsaLix.Controls

<Collection("Screens")>
Public Class SmartTextBoxTests

    ' Without a window manager no window has the X focus, and SendKeys finds no active window.
    <Runtime.InteropServices.DllImport("libX11")>
    Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("libX11")>
    Private Shared Function XSetInputFocus(display As IntPtr, window As IntPtr, revertTo As Integer, time As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libX11")>
    Private Shared Function XCloseDisplay(display As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The box as 047's search has it: the designers' empty RTF and caret, the applicants' names.
    ''' The keys go one by one through the program's message loop (Application.Run), as a user's
    ''' keys do: the list opens at "b", the further keys (a space and a period among them) come while it is shown, and Enter picks
    ''' its name.
    ''' </summary>
    <Fact>
    Public Sub KeysTypedWhileTheListIsShown_StayInTheBox_AndEnterPutsInTheName()
        Dim typed As String = Nothing
        Dim picked As String = Nothing
        ControlTests.RunOnUiThread(
            Sub()
                Using frm As New Form With {.Width = 400, .Height = 200}
                    Dim box As New SmartTextBox With {.Bounds = New Rectangle(10, 10, 300, 23), .Multiline = True}
                    box.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & vbCrLf & "\viewkind4\uc1\pard\f0\fs17\par" & vbCrLf & "}" & vbCrLf
                    box.SelectionStart = 0
                    box.ItemList = New List(Of String) From {"Alpha Motors GmbH", "Beta Robotics Inc."}
                    frm.Controls.Add(box)
                    ' A menu that an earlier test closed still holds Mono's keyboard: a menu of
                    ' the test's own takes it, and a click on its item gives it back.
                    Dim menu As New ContextMenuStrip
                    menu.Items.Add("x")
                    Dim steps As New Queue(Of Action)
                    steps.Enqueue(
                        Sub()
                            Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
                            XSetInputFocus(display, frm.Handle, 2, IntPtr.Zero)
                            XCloseDisplay(display)
                            box.Focus()
                            menu.Show(frm, Point.Empty)
                            menu.Items(0).PerformClick()
                        End Sub)
                    For Each key As Char In "beta robotics inc."
                        steps.Enqueue(Sub() SendKeys.Send(key))
                    Next
                    steps.Enqueue(
                        Sub()
                            typed = box.Text
                            SendKeys.Send("{ENTER}")
                        End Sub)
                    steps.Enqueue(
                        Sub()
                            picked = box.Text
                            frm.Close()
                        End Sub)
                    Using timer As New Windows.Forms.Timer With {.Interval = 500}
                        AddHandler timer.Tick, Sub() steps.Dequeue()()
                        AddHandler frm.Shown, Sub() timer.Start()
                        Application.Run(frm)
                    End Using
                End Using
            End Sub)

        Assert.Equal("beta robotics inc.", typed)
        Assert.Equal("Beta Robotics Inc.", picked)
    End Sub

End Class
