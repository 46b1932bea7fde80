''' <summary>
''' Holds a server result set's id with an optional name and hit count. Each constructor sets only
''' the values it is given, leaving Name empty and Count zero otherwise.
''' </summary>
Public Class SipResultSet
    Public Name As String = ""
    Public Id As Long = 0
    Public Count As Long = 0

    Sub New(inId As Long)
        Me.Id = inId
    End Sub

    Sub New(inId As Long, inName As String)
        Me.Id = inId
        Me.Name = inName
    End Sub

    Sub New(inId As Long, inCount As Long)
        Me.Id = inId
        Me.Count = inCount
    End Sub

    Sub New(inId As Long, inName As String, inCount As Long)
        Me.Id = inId
        Me.Name = inName
        Me.Count = inCount
    End Sub
End Class
