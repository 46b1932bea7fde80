''' <summary>
''' One country of the documents in the view, with the number of its documents and the kinds
''' (application/publication, grant, utility) still offered for the top list.
''' </summary>
Public Class CCKDType
    Public CC As String = ""
    Public CCCount As Integer = 0
    Public AppPublication As Boolean = True
    Public Grant As Boolean = True
    Public Utility As Boolean = True
End Class

''' <summary>
''' Orders the countries alphabetically.
''' </summary>
Public Class CCKDTypeSorting
    Implements IComparer(Of CCKDType)

    Public Function Compare(ByVal x As CCKDType, ByVal y As CCKDType) As Integer Implements IComparer(Of CCKDType).Compare
        Return String.Compare(x.CC, y.CC, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
