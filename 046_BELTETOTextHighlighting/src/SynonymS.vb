''' <summary>
''' A synonym that always reports itself as coming from a search, however it was created.
''' </summary>
Public Class SynonymS
    Inherits Synonym

    Public Sub New(ByVal parent As SynonymGroup, ByVal expression As String, ByVal isRegex As Boolean)
        MyBase.New(parent, expression, isRegex)
    End Sub

    Public Overrides ReadOnly Property IsFromSearch() As Boolean
        Get
            Return True
        End Get
    End Property
End Class
