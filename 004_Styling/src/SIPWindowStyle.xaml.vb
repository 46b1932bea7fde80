' Event handlers for elements of the custom window template, in the code-behind of the resource
' dictionary. Each title-bar handler reaches the templated window through ForWindowFromTemplate
' and issues a SystemCommands call: close, minimize, maximize or restore, or show the system menu.
' WindowLoaded subscribes WindowStateChanged, which resets the padding of the PART_Container
' border. When the window is maximized on the primary screen, that padding keeps its content
' within the work area.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Shell
Imports System.Windows.Interop
Imports System.Windows.Forms
Imports System.Xaml
Imports System.Windows.Markup

Partial Public Class SIPWindowStyleFunctions
    Inherits ResourceDictionary

        Private Sub IconMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
            ' Only a double (or higher) click on the icon closes the window; a single press does
            ' nothing here.
            If e.ClickCount > 1 Then
                ForWindowFromTemplate(sender, Sub(w)
                                                  SystemCommands.CloseWindow(w)
                                              End Sub)
            End If
        End Sub

        Private Sub IconMouseUp(sender As Object, e As MouseButtonEventArgs)
            Dim fe = TryCast(sender, FrameworkElement)
            ' The bottom-centre point of the icon is converted to screen coordinates, so the
            ' system menu opens just below the icon.
            Dim pt = fe.PointToScreen(New Point(fe.ActualWidth / 2, fe.ActualHeight))
            '' Show Menu
            ForWindowFromTemplate(sender, Sub(w)
                                              SystemCommands.ShowSystemMenu(w, pt)
                                          End Sub)

        End Sub

        Private Sub WindowLoaded(sender As Object, e As System.Windows.RoutedEventArgs)
            ' The state handler is attached only once the window has loaded, because it needs the
            ' applied template and a native handle.
            AddHandler CType(sender, Window).StateChanged, AddressOf WindowStateChanged
        End Sub

        Private Sub WindowStateChanged(sender As Object, e As System.EventArgs)
            Dim win = CType(sender, Window)
            ' The handle is used to find which monitor the window is on.
            Dim winHandle As IntPtr = GetWindowHandle(win)

            ' Get the border of the window
            Dim windowBorder = CType(win.Template.FindName("PART_Container", win), Border)

            ' When a window is maximized on a non-primary screen, the padding is left as it was.
            If win.WindowState = WindowState.Maximized Then
                ' Check if it is the primary screen
                Dim scr As Screen = Screen.FromHandle(winHandle)

                ' Example: on a 1920x1080 primary screen with a work area of 0,0,1920,1040, the
                ' padding becomes 7,7,7,45, which keeps the bottom edge above the taskbar.
                If scr.Primary Then
                    ' Set the window border padding properly to cover everything - 7 for Aero border
                    windowBorder.Padding = New Thickness(SystemParameters.WorkArea.Left + 7, SystemParameters.WorkArea.Top + 7, (SystemParameters.PrimaryScreenWidth - SystemParameters.WorkArea.Right) + 7, (SystemParameters.PrimaryScreenHeight - SystemParameters.WorkArea.Bottom) + 5)
                End If
            Else
                ' Set the window border padding to be 7 on all sides. This will make the shadows visible.
                windowBorder.Padding = New Thickness(7, 7, 7, 5)
            End If


        End Sub

        Private Sub CloseButtonClick(sender As Object, e As RoutedEventArgs)
            ForWindowFromTemplate(sender, Sub(w)
                                              SystemCommands.CloseWindow(w)
                                          End Sub)
        End Sub

        '' Minimize window
        Private Sub MinButtonClick(sender As Object, e As RoutedEventArgs)
            ForWindowFromTemplate(sender, Sub(w)
                                              SystemCommands.MinimizeWindow(w)
                                          End Sub)
        End Sub

        '' Maximize window
        Private Sub MaxButtonClick(sender As Object, e As RoutedEventArgs)
            ForWindowFromTemplate(sender, Sub(w)
                                              ' Toggles the state: a maximized window is restored,
                                              ' and any other state is maximized.
                                              If w.WindowState = WindowState.Maximized Then
                                                  SystemCommands.RestoreWindow(w)
                                              Else
                                                  SystemCommands.MaximizeWindow(w)
                                              End If
                                          End Sub)
        End Sub
End Class
