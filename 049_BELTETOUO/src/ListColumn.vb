''' <summary>
''' A column of a UserListView; it shows the attribute AttributeName of each row's object as text.
''' </summary>
Public Class ListColumn
    Protected m_headerText As String = ""
    Protected m_headerWidth As Integer = 60
    Protected m_attributeName As String = ""

    Public Property HeaderText As String
        Get
            Return m_headerText
        End Get
        Set(value As String)
            m_headerText = value
        End Set
    End Property

    Public Property HeaderWidth As Integer
        Get
            Return m_headerWidth
        End Get
        Set(value As Integer)
            m_headerWidth = value
        End Set
    End Property

    Public Property AttributeName As String
        Get
            Return m_attributeName
        End Get
        Set(value As String)
            m_attributeName = value
        End Set
    End Property

    ''' <summary>
    ''' A missing attribute gives an empty text.
    ''' </summary>
    Public Overridable Sub SetItemText(ByRef text As String, store As AttributeStore)
        Dim val As Object = store(m_attributeName)
        If val Is Nothing Then
            text = ""
        Else
            text = val.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the color handed in.
    ''' </summary>
    Public Overridable Sub SetItemFC(ByRef color As Color, store As AttributeStore)
    End Sub

    ''' <summary>
    ''' Keeps the color handed in.
    ''' </summary>
    Public Overridable Sub SetItemBG(ByRef color As Color, store As AttributeStore)
    End Sub
End Class

''' <summary>
''' A column that shows its attribute, a Color, as the cell background, without text.
''' </summary>
Public Class ColorListColumn
    Inherits ListColumn

    Public Overrides Sub SetItemText(ByRef text As String, store As AttributeStore)
        text = ""
    End Sub

    Public Overrides Sub SetItemBG(ByRef color As Color, store As AttributeStore)
        Dim val As Object = store(m_attributeName)
        If TypeOf val Is Color Then
            color = CType(val, Color)
        End If
    End Sub
End Class
