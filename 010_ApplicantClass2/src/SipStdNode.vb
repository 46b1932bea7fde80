Imports SipServerComm

''' <summary>
''' A standardised applicant term in a tree. Its children are the applicants assigned to the term,
''' with their group relations, loaded from the server when the node is first opened.
''' </summary>
Public Class SipStdNode
    Inherits ModelInterfaces.Node

    ''' <summary>Value ids of the columns: the name, the families in the result set and in all.</summary>
    Public Const Applicant As Integer = 1
    Public Const FamResult As Integer = 2
    Public Const FamTotal As Integer = 3

    Protected m_term As UserAss.SipStdTerm
    Protected m_withApplicants As Boolean
    Protected m_isLoaded As Boolean

    ''' <summary>
    ''' withApplicants False makes a node without children.
    ''' </summary>
    Public Sub New(ByVal term As UserAss.SipStdTerm, Optional ByVal withApplicants As Boolean = True)
        m_term = term
        m_withApplicants = withApplicants
    End Sub

    Public ReadOnly Property Term() As UserAss.SipStdTerm
        Get
            Return m_term
        End Get
    End Property

    Public Overrides Function GetValue(ByVal valueId As Integer) As Object
        Select Case valueId
            Case Applicant
                Return m_term.Name
            Case FamResult
                Return m_term.GetResultFamCnt()
            Case FamTotal
                Return m_term.FamCnt
            Case ValueType.Related
                Return m_term.IsRel()
        End Select
        Return Nothing
    End Function

    Public Overrides ReadOnly Property HasChilds() As Boolean
        Get
            Return m_withApplicants AndAlso (Not m_isLoaded OrElse ChildCount > 0)
        End Get
    End Property

    Public Overrides Sub LoadChilds()
        If Not m_withApplicants OrElse m_isLoaded Then Return
        For Each a As UserAss.Ass In GetApplicants()
            AddChild(New AssNode(a))
        Next
        m_isLoaded = True
    End Sub

    Protected Overridable Function GetApplicants() As UserAss.Ass()
        Return m_term.GetAss()
    End Function
End Class
