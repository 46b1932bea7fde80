''' <summary>
''' What a UserListView shows and allows: its columns, adding and editing, and the attribute bound
''' to the row checkboxes.
''' </summary>
Public Class ListOptions
    Protected m_columns As New List(Of ListColumn)
    Protected m_allowAdd As Boolean
    Protected m_allowEdit As Boolean
    Protected m_itemsCheckable As Boolean
    Protected m_itemsCheckAttribute As String = ""

    Public Property AllowAdd As Boolean
        Get
            Return m_allowAdd
        End Get
        Set(value As Boolean)
            m_allowAdd = value
        End Set
    End Property

    Public Property AllowEdit As Boolean
        Get
            Return m_allowEdit
        End Get
        Set(value As Boolean)
            m_allowEdit = value
        End Set
    End Property

    Public Property ItemsCheckable As Boolean
        Get
            Return m_itemsCheckable
        End Get
        Set(value As Boolean)
            m_itemsCheckable = value
        End Set
    End Property

    Public Property ItemsCheckAttribute As String
        Get
            Return m_itemsCheckAttribute
        End Get
        Set(value As String)
            m_itemsCheckAttribute = value
        End Set
    End Property

    ''' <summary>
    ''' Columns are shown in the order they are added.
    ''' </summary>
    Public Sub AddColumn(column As ListColumn)
        m_columns.Add(column)
    End Sub

    Public Function GetColumns() As ListColumn()
        Return m_columns.ToArray()
    End Function
End Class
