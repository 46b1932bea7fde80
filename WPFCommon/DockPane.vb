Imports System.Windows

''' <summary>
''' Base of the tool windows that stay open beside the main window, such as 041's assign tree.
''' </summary>
Public Class DockPane
    Inherits Window
End Class
