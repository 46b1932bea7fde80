' Marks a synonym group as coming from a search until any synonym not from a search is added to
' it. The flag starts True, and once it is cleared no code here sets it back.
Imports BELTETO.TextFormatting

Public Class SynonymGroupS
    Inherits SynonymGroup

    Protected m_isFromSearch As Boolean = True

    Public Sub New(ByVal parent As Schema, ByVal name As String)
        MyBase.New(parent, name, CType(Nothing, List(Of Synonym)))
    End Sub

    Public Sub New(ByVal parent As Schema, ByVal name As String, ByVal style As FormatStyle)
        MyBase.New(parent, name, style)
    End Sub

    Public Overloads Overrides Sub AddItem(ByVal item As Synonym)
        MyBase.AddItem(item)

        If Not item.IsFromSearch Then
            m_isFromSearch = False
        End If
    End Sub

    Public Overrides ReadOnly Property IsFromSearch() As Boolean
        Get
            Return m_isFromSearch
        End Get
    End Property
End Class
