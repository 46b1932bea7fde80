''' <summary>
''' Records which subclasses of Word occur in a selection. Init stores the given list and sets three
''' flags, each True when at least one element is of that type; the properties expose the flags and
''' can overwrite them until the next Init.
''' </summary>
Public Class WordControlSelection
    Protected m_containsWordAnonymous As Boolean
    Protected m_containsWordSynonymGroup As Boolean
    Protected m_containsWordSynonym As Boolean
    ''' <summary>
    ''' Starts as an empty list; Init stores the caller's list reference itself rather than a copy.
    ''' </summary>
    Protected m_list As new List(Of Word)

    Public Property ContainsWordAnonymous() As Boolean
        Get
            Return (m_containsWordAnonymous)
        End Get
        Set (ByVal value As Boolean)
            m_containsWordAnonymous = value
        End Set
    End Property

    Public Property ContainsWordSynonymGroup() As Boolean
        Get
            Return (m_containsWordSynonymGroup)
        End Get
        Set (ByVal value As Boolean)
            m_containsWordSynonymGroup = value
        End Set
    End Property

    Public Property ContainsWordSynonym() As Boolean
        Get
            Return (m_containsWordSynonym)
        End Get
        Set (ByVal value As Boolean)
            m_containsWordSynonym = value
        End Set
    End Property


    Public Sub Init (ByVal selWords As List(Of Word))
        m_list = selWords

        ' Reset first so results from an earlier Init do not carry over; an empty list leaves all
        ' three False.
        m_containsWordAnonymous = False
        m_containsWordSynonymGroup = False
        m_containsWordSynonym = False

        For Each w As Word in m_list
            ' The checks are separate Ifs rather than ElseIf because TypeOf also matches derived
            ' types, so one word can set several flags.
            If TypeOf w Is WordAnonymous Then
                m_containsWordAnonymous = True
            End If
            If TypeOf w Is WordSynonymGroup Then
                m_containsWordSynonymGroup = True
            End If
            If TypeOf w Is WordSynonym Then
                m_containsWordSynonym = True
            End If
        Next
    End Sub

End Class
