''' <summary>
''' Holds one stop word with its language tag and a flag marking it as project-specific. The
''' properties only read and write their fields, with no validation or case normalization.
''' </summary>
Public Class Stopword
    Protected m_lng As String
    Protected m_stopword As String
    Protected m_isProject As Boolean

    Property Lng As String
        Get
            Return m_lng
        End Get
        Set(value As String)
            m_lng = value
        End Set
    End Property
    Property StopWord As String
        Get
            Return Me.m_stopword
        End Get
        Set(value As String)
            Me.m_stopword = value
        End Set
    End Property

    Property IsProject As Boolean
        Get
            Return m_isProject
        End Get
        Set(value As Boolean)
            m_isProject = value
        End Set
    End Property
End Class
