''' <summary>
''' One comment as the server sends it: family, last change and its user, text.
''' </summary>
Public Structure TypeCmt
    Public famId As Long
    Public lMod As Date
    Public lModUsr As Long
    Public cmt As String
End Structure
