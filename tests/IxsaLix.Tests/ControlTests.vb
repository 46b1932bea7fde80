Imports IxsaLix.Controls

''' <summary>
''' Tests that share an xUnit collection run one at a time, so two screens never overlap while
''' pixels are read.
''' </summary>
<Collection("Screens")>
Public Class ControlTests

    ''' <summary>
    ''' True when the control shows more than one colour on the screen, so its paint code (and its
    ''' children's) ran. Mono's DrawToBitmap leaves out child controls, so the screen is read.
    ''' </summary>
    Private Shared Function PaintsSomething(ctrl As Control) As Boolean
        ' Copies the control's screen area, so it must be shown and uncovered. Every second pixel
        ' in both directions is compared with the top-left one, and a region of one colour gives
        ' False.
        Using bmp As New Bitmap(ctrl.Width, ctrl.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(ctrl.PointToScreen(Point.Empty), Point.Empty, ctrl.Size)
            End Using
            Dim first As Color = bmp.GetPixel(0, 0)
            For x As Integer = 0 To bmp.Width - 1 Step 2
                For y As Integer = 0 To bmp.Height - 1 Step 2
                    If bmp.GetPixel(x, y) <> first Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Runs work on its own STA thread, as a program's screen runs on its UI thread.
    ''' </summary>
    Friend Shared Sub RunOnUiThread(work As Action)
        ' An exception on another thread would not fail the test, so it is kept here and rethrown
        ' on the test thread. A screen that hangs past 30 s fails the Join assert.
        Dim failure As Exception = Nothing
        Dim th As New Global.System.Threading.Thread(
            Sub()
                Try
                    work()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ' Set before Start, because a thread's apartment state can only be chosen before it runs.
        th.SetApartmentState(Global.System.Threading.ApartmentState.STA)
        th.Start()
        Assert.True(th.Join(30000), "the screen did not finish")
        If failure IsNot Nothing Then Throw New Exception("the screen failed", failure)
    End Sub

    <Fact>
    Public Sub MainControls_AreCreatedAndPaintedOnAForm()
        RunOnUiThread(
            Sub()
                Using frm As New Form With {.Width = 700, .Height = 500}
                    Dim button As New SipSimpleButton("Search") With {.Bounds = New Rectangle(5, 5, 120, 26)}
                    Dim check As New SipSimpleButton("Only granted") With {.Bounds = New Rectangle(130, 5, 140, 26), .ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.check}
                    Dim dropDown As New SipDropDownButton With {.Bounds = New Rectangle(280, 5, 140, 26)}
                    ' Items.Add returns the new item, whose Name becomes its key; SelectedKey "2"
                    ' therefore selects Inventor, which is checked below.
                    dropDown.Items.Add("Applicant").Name = "1"
                    dropDown.Items.Add("Inventor").Name = "2"
                    dropDown.SelectedKey = "2"
                    Dim progress As New SipProgressBar With {.Bounds = New Rectangle(430, 5, 200, 20), .GreenPercent = 60}
                    Dim text As New SipFlatTextBox With {.Bounds = New Rectangle(5, 40, 300, 100)}
                    text.Text = "A method for the production of a patent document"
                    Dim tree As New SipTreeView With {.Bounds = New Rectangle(310, 40, 200, 150)}
                    Dim folder As New SipTreeNode("Folder")
                    folder.Nodes.Add(New SipTreeNode("Document"))
                    tree.Nodes.Add(folder)
                    tree.ExpandAll()
                    Dim view As New SipExtendedView With {.Bounds = New Rectangle(5, 200, 400, 150)}
                    view.Columns.Add("nr", "Number")
                    view.Columns.Add("title", "Title")
                    view.Rows.Add(1, New Object() {"EP1000000", "Brake disc"}, "")
                    view.Rows.Add(2, New Object() {"US2000000", "Wheel"}, "")
                    Dim tabs As New SipTabControl With {.Bounds = New Rectangle(410, 200, 250, 150)}
                    tabs.AddTab("one", "Results", 80)
                    tabs.AddTab("two", "Family", 80)
                    Dim menu As New SipContextMenu
                    menu.Items.Add("Copy")
                    menu.Items.Add("Export")
                    ' The context menu is not added to the form's controls; it is shown on its own
                    ' at a point.
                    frm.Controls.AddRange(New Control() {button, check, dropDown, progress, text, tree, view, tabs})
                    frm.Show()
                    menu.Show(frm, New Point(450, 380))
                    ' Refresh and DoEvents let the paint messages run before the screen is read.
                    frm.Refresh()
                    Application.DoEvents()

                    Assert.Equal("Inventor", dropDown.SelectedItem)
                    For Each ctrl As Control In New Control() {button, check, dropDown, progress, text, tree, view, tabs, menu}
                        Assert.True(PaintsSomething(ctrl), ctrl.GetType.Name & " painted nothing")
                    Next
                    ' The menu is closed before the Using block disposes the form.
                    menu.Close()
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub SipFlatTextBox_ScrollPositionMovesTheText()
        RunOnUiThread(
            Sub()
                Using frm As New Form With {.Width = 400, .Height = 300}
                    Dim text As New SipFlatTextBox With {.Bounds = New Rectangle(5, 5, 300, 100)}
                    frm.Controls.Add(text)
                    frm.Show()
                    ' Sixty lines joined by LF are taller than the 100-pixel box, so the text can
                    ' scroll.
                    text.Text = String.Join(vbLf, Enumerable.Range(1, 60).Select(Function(i) "claim " & i))
                    Application.DoEvents()
                    Assert.Equal(0, text.ScrollPosition)

                    text.ScrollPosition = 120
                    Application.DoEvents()
                    Assert.Equal(120, text.ScrollPosition)
                    ' A negative Y for the first character means the text has moved up inside the
                    ' box.
                    Assert.True(text.TextBox.GetPositionFromCharIndex(0).Y < 0, "the text did not move up")
                    text.ScrollPosition = 0
                    Assert.Equal(0, text.ScrollPosition)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub SipRTFCell_PaintKeepsTheValueOfACopiedRow()
        RunOnUiThread(
            Sub()
                Using frm As New Form With {.Width = 400, .Height = 300}
                    Dim view As New SipExtendedView With {.Bounds = New Rectangle(5, 5, 380, 200)}
                    view.Columns.Add(New SipRTFColumn With {.Name = "title", .Width = 300})
                    frm.Controls.Add(view)
                    Dim doc As New IxsaLix.Data.RTF.Document
                    doc.Elements.Add(New IxsaLix.Data.RTF.Text("Brake disc", IxsaLix.Data.RTF.Color.Red, True))
                    view.Rows.Add(1, New Object() {doc.RTF}, "")
                    ' The second row is a clone of the first, so painting must leave the value of
                    ' both the original and the copy intact.
                    view.Rows.Add(2, CType(view.RowsOrg(0).Clone(), DataGridViewRow))
                    frm.Show()
                    frm.Refresh()
                    Application.DoEvents()
                    Assert.Equal("Brake disc", view.RowsOrg(0).Cells(0).Value)
                    Assert.Equal("Brake disc", view.RowsOrg(1).Cells(0).Value)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub SipRTFCell_TakesReadOnlyBeforeItIsInAGrid()
        ' Runs on the test thread with no form, because the cell is never placed in a grid.
        Dim cell As New SipRTFCell
        cell.ReadOnly = True
        Assert.True(cell.ReadOnly)
    End Sub

End Class
