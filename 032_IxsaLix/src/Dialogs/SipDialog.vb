' Shows a modal message box built from a form instead of the standard MessageBox, with the same
' button, icon and default-button choices. Every static Show overload forwards to the private
' constructor. The constructor lays out the buttons, icons and title, and attaches one shared
' click handler to all three buttons. That handler turns the clicked button into a DialogResult
' through _buttons, which the constructor stores, so the button layout and the handler's mapping
' must always agree.
Imports IxsaLix.Diagnostics

Namespace Dialogs
Public Class SipDialog
    ''' <summary>
    ''' Each overload fills the arguments it lacks with the same defaults: no heading, an OK button
    ''' only, no message icon, no form icon and Button1 as the default button.
    ''' </summary>
    Public Shared Function Show(ByVal text As String) As DialogResult
        Using dialog As New SipDialog(text, Nothing, MessageBoxButtons.OK, _
                                        MessageBoxIcon.None, Nothing, _
                                        MessageBoxDefaultButton.Button1)
        ' The Using block disposes the form as soon as ShowDialog returns. The result still comes
        ' back, because the value is taken before disposal.
        Return dialog.ShowDialog()
        End Using
    End Function
    Public Shared Function Show(ByVal text As String, _
                                ByVal heading As String) As DialogResult
        Using dialog As New SipDialog(text, heading, MessageBoxButtons.OK, _
                                        MessageBoxIcon.None, Nothing, _
                                        MessageBoxDefaultButton.Button1)
        Return dialog.ShowDialog()
        End Using
    End Function
    Public Shared Function Show(ByVal text As String, _
                                ByVal heading As String, _
                                ByVal buttons As MessageBoxButtons) As DialogResult
        Using dialog As New SipDialog(text, heading, buttons, _
                                        MessageBoxIcon.None, Nothing, _
                                        MessageBoxDefaultButton.Button1)
        Return dialog.ShowDialog()
        End Using
    End Function
    Public Shared Function Show(ByVal text As String, _
                                ByVal heading As String, _
                                ByVal buttons As MessageBoxButtons, _
                                ByVal icon As MessageBoxIcon) As DialogResult
        Using dialog As New SipDialog(text, heading, buttons, _
                                        icon, Nothing, _
                                        MessageBoxDefaultButton.Button1)
        Return dialog.ShowDialog()
        End Using
    End Function
    Public Shared Function Show(ByVal text As String, _
                                ByVal heading As String, _
                                ByVal buttons As MessageBoxButtons, _
                                ByVal icon As MessageBoxIcon, _
                                ByVal formIcon As Image) As DialogResult
        Using dialog As New SipDialog(text, heading, buttons, _
                                        icon, formIcon, _
                                        MessageBoxDefaultButton.Button1)
        Return dialog.ShowDialog()
        End Using
    End Function
    Public Shared Function Show(ByVal text As String, _
                                ByVal heading As String, _
                                ByVal buttons As MessageBoxButtons, _
                                ByVal icon As MessageBoxIcon, _
                                ByVal formIcon As Image, _
                                ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        Using dialog As New SipDialog(text, heading, buttons, _
                                        icon, formIcon, _
                                        defaultButton)
        Return dialog.ShowDialog()
        End Using
    End Function

    ''' <summary>
    ''' The button set chosen at construction, kept so that ButtonClick can tell which result a
    ''' given button stands for.
    ''' </summary>
    Private _buttons As MessageBoxButtons
    ''' <summary>
    ''' Private, so callers can reach the dialog only through Show, which always disposes it. A
    ''' Nothing heading simply leaves the title bar empty.
    ''' </summary>
    Private Sub New(ByVal text As String, _
                    ByVal heading As String, _
                    ByVal buttons As MessageBoxButtons, _
                    ByVal icon As MessageBoxIcon, _
                    ByVal formIcon As Image, _
                    ByVal defaultButton As MessageBoxDefaultButton)

        ' Call a helper function which creates your dialog box. InitializeComponent is required to initialize form controls.
        InitializeComponent()
        ' Initialize dialog box controls such as labels and buttons.
        _buttons = buttons

        textLabel.Text = text
        Me.Text = heading

        AddHandler button1.Click, _
            New EventHandler(AddressOf ButtonClick)
        AddHandler button2.Click, _
            New EventHandler(AddressOf ButtonClick)
        AddHandler button3.Click, _
            New EventHandler(AddressOf ButtonClick)

        ' Set form icon, if any. Use try/catch block in case the Icon is invalid.
        Try
            ' A Nothing or non-Bitmap formIcon switches to
            ' FixedDialog, which shows no title bar icon.
            Dim bitmapIcon As System.Drawing.Bitmap = TryCast(formIcon, System.Drawing.Bitmap)
            If bitmapIcon Is Nothing Then
                Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Else
                ' GetHicon creates an unmanaged icon handle. Icon.FromHandle does not take
                ' ownership of that handle, so the icon is cloned before DestroyIcon frees it.
                ' Without the clone, Me.Icon would point at a destroyed handle.
                Dim hIcon As IntPtr = bitmapIcon.GetHicon
                Me.Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), System.Drawing.Icon)
                WindowsAPI.User32.DestroyIcon(hIcon)
            End If
        Catch ex As Exception
            ' Any failure while converting the image is reported and leads to the same iconless
            ' FixedDialog border as a missing image.
            ErrorReporting.ReportError(ex)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        End Try

        ' Set the buttons to display on the dialog box.
        Select Case buttons
            ' The minimum width grows by 100 pixels for each visible button, from 160 for one
            ' button to 360 for three. button1 always carries the last choice (OK, Cancel, No or
            ' Ignore).
            Case MessageBoxButtons.OK
                button3.Visible = False
                button2.Visible = False
                button1.Text = "&OK"
                Me.MinimumSize = New System.Drawing.Size(160, 161)
            ' In the two-button layouts, button2 holds the affirmative choice and button1 holds
            ' Cancel or No. ButtonClick relies on this same placement.
            Case (MessageBoxButtons.OKCancel)
                button3.Visible = False
                button2.Text = "&OK"
                button1.Text = "&Cancel"
                Me.MinimumSize = New System.Drawing.Size(260, 161)
            Case (MessageBoxButtons.RetryCancel)
                button3.Visible = False
                button2.Text = "&Retry"
                button1.Text = "&Cancel"
                Me.MinimumSize = New System.Drawing.Size(260, 161)
            Case (MessageBoxButtons.YesNo)
                button3.Visible = False
                button2.Text = "&Yes"
                button1.Text = "&No"
                Me.MinimumSize = New System.Drawing.Size(260, 161)
            ' Only the three-button layouts leave button3 visible, and it takes the first choice
            ' (Yes or Abort).
            Case (MessageBoxButtons.YesNoCancel)
                button3.Text = "&Yes"
                button2.Text = "&No"
                button1.Text = "&Cancel"
                Me.MinimumSize = New System.Drawing.Size(360, 161)
            Case (MessageBoxButtons.AbortRetryIgnore)
                button3.Text = "&Abort"
                button2.Text = "&Retry"
                button1.Text = "&Ignore"
                Me.MinimumSize = New System.Drawing.Size(360, 161)
        End Select

        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager("ZalrotraDialog.Resources", _
                System.Reflection.Assembly.GetExecutingAssembly)

        ' Set the icon to display on the dialog box.
        Select Case icon
            ' MessageBoxIcon aliases such as Hand, Stop, Exclamation and Asterisk share values
            ' with these members, so they match these cases too.
            Case (MessageBoxIcon.Error)
                iconPictureBox.Image = My.Resources.cross_circle
            Case (MessageBoxIcon.Warning)
                iconPictureBox.Image = My.Resources.exclamation
            Case (MessageBoxIcon.Information)
                iconPictureBox.Image = My.Resources.information
            Case (MessageBoxIcon.Question)
                iconPictureBox.Image = My.Resources.Question
            Case (MessageBoxIcon.None)
                iconPictureBox.Visible = False
        End Select

        ' Set the default button for the dialog box.
        Select Case (defaultButton)
            ' Because the overloads default to Button1, an OKCancel or YesNo dialog opens with the
            ' focus on Cancel or No, not on the affirmative button.
            Case (MessageBoxDefaultButton.Button1)
                button1.Select()
            Case (MessageBoxDefaultButton.Button2)
                button2.Select()
            Case (MessageBoxDefaultButton.Button3)
                button3.Select()
        End Select
    End Sub

    ''' <summary>
    ''' Setting Me.DialogResult on a modal form closes it, and ShowDialog returns that value. The
    ''' mapping follows the constructor's layout. For example, in YesNoCancel, button3 gives Yes,
    ''' button2 gives No and anything else gives Cancel.
    ''' </summary>
    Private Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Select Case _buttons
            Case (MessageBoxButtons.AbortRetryIgnore)
                ' In AbortRetryIgnore, button1 gives Ignore, button2 gives Retry and button3 falls
                ' through to Abort.
                If sender.Equals(button1) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
                ElseIf sender.Equals(button2) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.Retry
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                End If
            Case (MessageBoxButtons.OK)
                If sender.Equals(button1) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                End If
            Case (MessageBoxButtons.OKCancel)
                If sender.Equals(button2) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                End If
            Case (MessageBoxButtons.RetryCancel)
                If sender.Equals(button2) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.Retry
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                End If
            Case (MessageBoxButtons.YesNo)
                If sender.Equals(button2) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.Yes
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.No
                End If
            Case (MessageBoxButtons.YesNoCancel)
                If sender.Equals(button3) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.Yes
                ElseIf sender.Equals(button2) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.No
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                End If
        End Select
    End Sub
End Class
End Namespace
