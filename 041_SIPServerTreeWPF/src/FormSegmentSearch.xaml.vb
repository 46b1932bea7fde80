''' <summary>
''' Declares the search window class; its callers set the DataContext.
''' </summary>
Public Class FormSegmentSearch
End Class
