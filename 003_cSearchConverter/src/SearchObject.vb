''' <summary>
''' Plain holder for one SrchIdx row plus its SearchField list, filled by CreateSearchObject.
''' </summary>
Public Class SearchObject
    Public id As Long
    Public name As String
    Public crTime As DateTime
    Public type As SearchLocationType
    Public appendResId As Long
    Public saveResId As Long
    Public dateBehind As Integer
    Public fields As ArrayList
End Class
