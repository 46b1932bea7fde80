''' <summary>
''' Holds a named search with an id and last-modified time, raising a change notification through
''' the base view model on each property set so bound views refresh; SearchComparer orders these
''' entries by name, ignoring case.
''' </summary>
Public Class Search
    Inherits WPFCommon.BaseViewModel
    Private m_SearchName As String, m_SearchId As Long, meLModTme As Date

    Public Property SearchName As String
        Get
            Return m_SearchName
        End Get
        Set(value As String)

            m_SearchName = value
            ' The notified string must match the property name exactly, or bindings will not
            ' update.
            OnPropertyChanged("SearchName")
        End Set
    End Property

    Public Property SearchId As Long
        Get
            Return m_SearchId
        End Get
        Set(value As Long)

            m_SearchId = value
            OnPropertyChanged("SearchId")
        End Set
    End Property

    Public Property LModTme As Date
        Get
            Return meLModTme
        End Get
        Set(value As Date)
            meLModTme = value
            OnPropertyChanged("LModTme")
        End Set
    End Property

    ''' <summary>
    ''' WPF lists show the name when no template is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_SearchName
    End Function
End Class
Public Class SearchComparer
    Implements IComparer(Of Search)

    Public Function Compare(x As Search, y As Search) As Integer Implements IComparer(Of Search).Compare
        ' Both names are upper-cased first, so "abc" versus "ABC" returns 0; a Nothing name raises
        ' an exception.
        If x.SearchName.ToUpper > y.SearchName.ToUpper Then
            Return 1
        ElseIf y.SearchName.ToUpper > x.SearchName.ToUpper Then
            Return -1
        End If
        Return 0
    End Function
End Class
