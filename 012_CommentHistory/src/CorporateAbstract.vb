''' <summary>
''' The family note of the document shown in frmCmt, as it is uploaded: its text, the user who
''' writes it and the family member it belongs to.
''' </summary>
Public Class CorporateAbstract
    Public Text As String = ""
    Public CreateUserId As Long = 0
    Public MemId As Long = 0
    Public FamId As Long = 0
End Class
