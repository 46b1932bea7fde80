''' <summary>
''' One additional field in the history list (frmHistory): its documents keyed by document id.
''' </summary>
Public Class FieldObject
    Public id As Long
    Public name As String = ""
    Public Documents As New Hashtable

    Public Function Item(ByVal docId As Long) As DocObject
        Return Documents.Item(docId)
    End Function
End Class

''' <summary>
''' One document of a field: its values keyed by LastModTime.
''' </summary>
Public Class DocObject
    Public docId As Long
    Public Values As New Hashtable

    Public Function Item(ByVal lModTime As Date) As ValueObject
        Return Values.Item(lModTime)
    End Function
End Class

''' <summary>
''' One version of a field value.
''' </summary>
Public Class ValueObject
    Public Value As String = ""
    Public LastModTime As Date
    Public LastModUserName As String = ""
End Class
