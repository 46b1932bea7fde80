''' <summary>
''' Pairs a name with an integer permission mask and decides whether a permission value grants it,
''' either as a numeric level or as a bit test.
''' </summary>
Public Class PermissionType
    Protected m_pmask As Integer
    Protected m_name As String
    Protected m_incrPms As Boolean

    Public Sub New(pmask As Integer, name As String, Optional pmsincr As Boolean = True)
        m_pmask = pmask
        m_name = name
        m_incrPms = pmsincr
    End Sub

    Public Property PMask() As Integer
        Get
            Return m_pmask
        End Get
        Set(value As Integer)
            m_pmask = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(value As String)
            m_name = value
        End Set
    End Property

    Public Property IncrPms() As Boolean
        Get
            Return m_incrPms
        End Get
        Set(value As Boolean)
            m_incrPms = value
        End Set
    End Property

    Public Function HasPms(p As Integer) As Boolean
        ' With increments on, any value at or above the mask passes: mask 4 accepts 8, although 8
        ' shares no bits with 4.
        If m_incrPms AndAlso p >= m_pmask Then
            Return True
        End If
        ' Otherwise every mask bit must be set in p: mask 6 passes p 7 and fails p 5, and a zero
        ' mask passes any p.
        Return ((p And m_pmask) = m_pmask)
    End Function
End Class
