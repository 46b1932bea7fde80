Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Interop
Imports System.Windows.Media.Imaging

''' <summary>
''' Message box in the SIP window style. Show takes and returns the Windows Forms types, as
''' MessageBox.Show does; closing the window without a button returns DialogResult.None. Callers
''' import this class (Imports Styling.WPFDialog), so it is no window: a window's members, imported
''' with it, would clash with theirs.
''' </summary>
Public NotInheritable Class WPFDialog

    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon) As System.Windows.Forms.DialogResult
        ' Each button's click handler writes its result into this local before closing the window,
        ' and Show reads it only after ShowDialog has returned.
        Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.None

        Dim win As New SIPWindow()
        win.Title = caption
        win.ShowMinMaxButton = False
        win.ResizeMode = ResizeMode.NoResize
        ' The window takes the size of its content, but MaxWidth 500 caps it, so a long text wraps
        ' inside the TextBlock instead of widening the window.
        win.SizeToContent = SizeToContent.WidthAndHeight
        win.WindowStartupLocation = WindowStartupLocation.CenterScreen
        win.MaxWidth = 500

        ' A DockPanel lets its last child fill the space left over, so the order of adding
        ' matters: the button panel docked at the bottom, then the icon docked left, then the
        ' text, which takes the rest.
        Dim panel As New DockPanel()
        panel.Margin = New Thickness(10)

        ' One button per result of the given button set, right-aligned below the text.
        Dim buttonPanel As New StackPanel()
        buttonPanel.Orientation = Orientation.Horizontal
        buttonPanel.HorizontalAlignment = HorizontalAlignment.Right
        buttonPanel.Margin = New Thickness(0, 10, 0, 0)
        DockPanel.SetDock(buttonPanel, Dock.Bottom)
        For Each res As System.Windows.Forms.DialogResult In GetResults(buttons)
            Dim btn As New Button()
            ' The caption is the enum name, so DialogResult.Retry shows as "Retry".
            btn.Content = res.ToString()
            btn.MinWidth = 75
            btn.Margin = New Thickness(5, 0, 0, 0)
            ' Only the first button added is the default one and answers Enter: for YesNoCancel
            ' that is Yes, for OKCancel it is OK.
            btn.IsDefault = (buttonPanel.Children.Count = 0)
            ' Only a Cancel button answers Escape, so button sets without one, such as YesNo, get
            ' no cancel button.
            btn.IsCancel = (res = System.Windows.Forms.DialogResult.Cancel)
            ' Each pass makes its own copy, so each lambda captures its own result rather than the
            ' loop variable.
            Dim btnResult = res
            AddHandler btn.Click, Sub()
                                      result = btnResult
                                      win.Close()
                                  End Sub
            buttonPanel.Children.Add(btn)
        Next
        panel.Children.Add(buttonPanel)

        If icon <> System.Windows.Forms.MessageBoxIcon.None Then
            Dim img As New Image()
            ' The GDI+ icon from GetSystemIcon is turned into a WPF bitmap through its handle, and
            ' Int32Rect.Empty takes the whole icon.
            img.Source = Imaging.CreateBitmapSourceFromHIcon(GetSystemIcon(GetDialogType(icon)).Handle, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())
            img.Width = 32
            img.Height = 32
            img.Margin = New Thickness(0, 0, 10, 0)
            img.VerticalAlignment = VerticalAlignment.Top
            DockPanel.SetDock(img, Dock.Left)
            panel.Children.Add(img)
        End If

        Dim txt As New TextBlock()
        txt.Text = text
        txt.TextWrapping = TextWrapping.Wrap
        txt.VerticalAlignment = VerticalAlignment.Center
        panel.Children.Add(txt)

        win.Content = panel
        ' ShowDialog blocks until the window closes, whether by a button handler or in any other
        ' way.
        win.ShowDialog()
        Return result
    End Function

    Private Shared Function GetResults(ByVal buttons As System.Windows.Forms.MessageBoxButtons) As System.Windows.Forms.DialogResult()
        ' Each array lists the buttons from left to right; a single OK covers MessageBoxButtons.OK
        ' and any other value.
        Select Case buttons
            Case System.Windows.Forms.MessageBoxButtons.OKCancel
                Return {System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel}
            Case System.Windows.Forms.MessageBoxButtons.AbortRetryIgnore
                Return {System.Windows.Forms.DialogResult.Abort, System.Windows.Forms.DialogResult.Retry, System.Windows.Forms.DialogResult.Ignore}
            Case System.Windows.Forms.MessageBoxButtons.YesNoCancel
                Return {System.Windows.Forms.DialogResult.Yes, System.Windows.Forms.DialogResult.No, System.Windows.Forms.DialogResult.Cancel}
            Case System.Windows.Forms.MessageBoxButtons.YesNo
                Return {System.Windows.Forms.DialogResult.Yes, System.Windows.Forms.DialogResult.No}
            Case System.Windows.Forms.MessageBoxButtons.RetryCancel
                Return {System.Windows.Forms.DialogResult.Retry, System.Windows.Forms.DialogResult.Cancel}
            Case Else
                Return {System.Windows.Forms.DialogResult.OK}
        End Select
    End Function

    ''' <summary>
    ''' Hand, Stop and Error share one value, as do Exclamation and Warning, Asterisk and Information.
    ''' </summary>
    Private Shared Function GetDialogType(ByVal icon As System.Windows.Forms.MessageBoxIcon) As WPFDialogType
        ' Error, Warning and Question are the only values with their own case, so Information and
        ' any other icon fall to Info; Show never passes None here.
        Select Case icon
            Case System.Windows.Forms.MessageBoxIcon.Error
                Return WPFDialogType._Error
            Case System.Windows.Forms.MessageBoxIcon.Question
                Return WPFDialogType.Question
            Case System.Windows.Forms.MessageBoxIcon.Warning
                Return WPFDialogType.Warning
            Case Else
                Return WPFDialogType.Info
        End Select
    End Function

    Private Shared Function GetSystemIcon(ByVal dialogType As WPFDialogType) As System.Drawing.Icon
        ' Each WPFDialogType maps to the system icon of the same kind, and Info or any value not
        ' listed gives the Information icon.
        Select Case dialogType
            Case WPFDialogType._Error
                Return System.Drawing.SystemIcons.Error
            Case WPFDialogType.Question
                Return System.Drawing.SystemIcons.Question
            Case WPFDialogType.Warning
                Return System.Drawing.SystemIcons.Warning
            Case Else
                Return System.Drawing.SystemIcons.Information
        End Select
    End Function
End Class
