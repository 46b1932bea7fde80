Imports IxsaLix.Controls

<Collection("Screens")>
Public Class SipSimpleViewCheckTests

    ''' <summary>
    ''' A SipSimpleView that takes a left click as the window system hands it over: the button's
    ''' down and up messages at a point of its client area.
    ''' </summary>
    Private Class ClickedView
        Inherits SipSimpleView

        Public Sub ClickAt(p As Point)
            Dim lParam As New IntPtr((p.Y << 16) Or p.X)
            WndProc(Message.Create(Handle, &H201, New IntPtr(1), lParam))
            WndProc(Message.Create(Handle, &H202, IntPtr.Zero, lParam))
        End Sub
    End Class

    <Fact>
    Public Sub ClickOnCheckBox_TicksItAndTheNextClickUnticksIt()
        ControlTests.RunOnUiThread(
            Sub()
                Using frm As New Form With {.Width = 400, .Height = 300}
                    Dim view As New ClickedView With {.Dock = DockStyle.Fill}
                    view.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = "use"})
                    view.Columns.Add("cc", "CC")
                    view.Rows.Add(Nothing, "DE")
                    view.Rows.Add(Nothing, "JP")
                    frm.Controls.Add(view)
                    frm.Show()
                    Application.DoEvents()
                    Dim box As Rectangle = view.GetCellDisplayRectangle(0, 1, False)
                    Dim centre As New Point(box.X + box.Width \ 2, box.Y + box.Height \ 2)

                    ' EndEdit is what the list's leaving (a click on Ok) does with an edit left open.
                    view.ClickAt(centre)
                    view.EndEdit()
                    Assert.True(CBool(view.Rows(1).Cells(0).EditedFormattedValue), "the first click did not tick the box")
                    Assert.True(CBool(view.Rows(1).Cells(0).Value))
                    view.ClickAt(centre)
                    view.EndEdit()
                    Assert.False(CBool(view.Rows(1).Cells(0).EditedFormattedValue), "the second click did not untick the box")
                    Assert.False(CBool(view.Rows(1).Cells(0).Value))
                End Using
            End Sub)
    End Sub

End Class
