''' <summary>
''' Plain data record holding a numeric id, a name and a selection flag.
''' </summary>
Public Class GroupType
    Public Id As Long
    Public Name As String
    Public IsSelected As Boolean
End Class
