Imports IxsaLix.Dialogs
Imports IxsaLix.Forms

<Collection("Screens")>
Public Class DialogTests

    ''' <summary>
    ''' Runs work on its own STA thread and, once a dialog of type T is shown, hands it to press,
    ''' which clicks one of its buttons as a user would.
    ''' </summary>
    Private Shared Sub RunAndPress(Of T As Form)(work As Action, press As Action(Of T))
        Dim failure As Exception = Nothing
        ' The work runs on its own thread, and the Timer is created on that thread, so its Tick
        ' fires inside the modal loop of the dialog that work opens.
        Dim th As New Global.System.Threading.Thread(
            Sub()
                Dim timer As New System.Windows.Forms.Timer With {.Interval = 500}
                AddHandler timer.Tick,
                    Sub()
                        ' Polls every 500 ms for a visible form of type T, and stops the timer
                        ' before pressing so the dialog is handled once.
                        For Each f As Form In Application.OpenForms
                            If TypeOf f Is T AndAlso f.Visible Then
                                timer.Stop()
                                press(DirectCast(f, T))
                                Exit For
                            End If
                        Next
                    End Sub
                timer.Start()
                Try
                    work()
                Catch ex As Exception
                    failure = ex
                End Try
                timer.Dispose()
            End Sub)
        ' Windows Forms dialogs need a single-threaded apartment.
        th.SetApartmentState(Global.System.Threading.ApartmentState.STA)
        th.Start()
        ' A dialog that never appears or never closes fails the test after 30 seconds instead of
        ' hanging the run.
        Assert.True(th.Join(30000), "the dialog did not close")
        ' An exception on the worker thread would not reach xUnit, so it is rethrown here with the
        ' original as inner exception.
        If failure IsNot Nothing Then Throw New Exception("the dialog failed", failure)
    End Sub

    ''' <summary>
    ''' Searches depth-first through nested controls and returns the first button whose text matches
    ''' exactly, "&amp;" mnemonic included, or Nothing.
    ''' </summary>
    Private Shared Function FindButton(parent As Control, text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text = text Then Return DirectCast(c, Button)
            Dim inner As Button = FindButton(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub SipDialog_ReturnsTheResultOfThePressedButton()
        Dim result As DialogResult = DialogResult.None
        RunAndPress(Of SipDialog)(
            Sub() result = SipDialog.Show("Delete the entry?", "Question", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question),
            Sub(dlg) FindButton(dlg, "&No").PerformClick())
        ' The press of the button labelled "&No" must come back as DialogResult.No from the shared
        ' Show.
        Assert.Equal(DialogResult.No, result)
    End Sub

    ''' <summary>
    ''' The click ends the modal dialog and gives the window behind it back to the user.
    ''' </summary>
    <Fact>
    Public Sub DialogBox_ReportsTheClickedButton()
        Dim dlg As DialogBox = Nothing
        Dim clicked As Object = Nothing
        Dim ownerEnabled As Boolean = False
        RunAndPress(Of DialogBox)(
            Sub()
                Dim owner As New Form
                owner.Show()
                dlg = New DialogBox
                AddHandler dlg.ButtonClick, Sub(sender, btn) clicked = btn
                ' ShowYesNo blocks until a button is clicked, so the lines after it run only once
                ' the dialog has closed.
                dlg.ShowYesNo("Save the changes?", "Question")
                ' Read after the dialog returns, this proves the owner is enabled again.
                ownerEnabled = owner.Enabled
                owner.Close()
            End Sub,
            Sub(d) d.Buttons.No.PerformClick())
        ' The checks compare by reference, so ClickedButton and the event argument must be the
        ' very No button.
        Assert.Same(dlg.Buttons.No, dlg.ClickedButton)
        Assert.Same(dlg.Buttons.No, clicked)
        Assert.Equal("Question", dlg.Caption)
        Assert.True(ownerEnabled)
    End Sub

    <Fact>
    Public Sub DialogBox_ShowInputKeepsTheTypedText()
        Dim dlg As DialogBox = Nothing
        RunAndPress(Of DialogBox)(
            Sub()
                dlg = New DialogBox
                dlg.ShowInput("Name of the folder:")
            End Sub,
            Sub(d)
                ' The text is set before OK is clicked, and the asserts show it is still in Input
                ' after the dialog closed.
                d.Items.Input.Text = "Patents 2024"
                d.Buttons.OK.PerformClick()
            End Sub)
        Assert.Same(dlg.Buttons.OK, dlg.ClickedButton)
        Assert.Equal("Patents 2024", dlg.Items.Input.Text)
    End Sub

End Class
