''' <summary>
''' Orders strings by length only: shorter strings sort first, and strings of equal length compare
''' as equal whatever their characters, so "B" comes before "AA".
''' </summary>
Public Class SgtComparer
    Implements IComparer(Of String)

    Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
        Dim tmp_retval As Integer
        If x.Length > y.Length Then
            tmp_retval = 1
        ElseIf x.Length < y.Length Then
            tmp_retval = -1
        Else
            tmp_retval = 0
        End If
        Return tmp_retval
    End Function
End Class
