' Helpers for the window-template handlers. One finds the Window that owns a template element and
' runs an action on it. The other returns that window's native handle.
Imports System.Windows
Imports System.Windows.Interop

Friend Module LocalExtensions

    Public Sub ForWindowFromTemplate(templateFrameworkElement As Object, action As Action(Of Window))
        ' If the element's templated parent is not a Window, TryCast yields Nothing and the action
        ' is skipped.
        Dim win = TryCast(CType(templateFrameworkElement, FrameworkElement).TemplatedParent, Window)
        If win IsNot Nothing Then
            action(win)
        End If
    End Sub

    Public Function GetWindowHandle(win As Window) As IntPtr
        Dim helper As New WindowInteropHelper(win)
        Return helper.Handle
    End Function
End Module
