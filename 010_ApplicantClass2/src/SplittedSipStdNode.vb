Imports SipServerComm

''' <summary>
''' A term found by a search, split into the applicants of the term and the partner terms that the
''' search reply names with the families they share.
''' </summary>
Public Class SplittedSipStdNode
    Inherits SipStdNode

    Public Sub New(ByVal term As UserAss.SipStdTerm)
        MyBase.New(term)
    End Sub

    Public Overrides Sub LoadChilds()
        If m_isLoaded Then Return
        MyBase.LoadChilds()
        For Each ref As UserAss.SipStdRef In m_term.GetPartnerApplicants()
            AddChild(New SplittedSipStdPartnerChildNode(ref))
        Next
    End Sub

    ''' <summary>
    ''' The applicants that came with the search reply (the server is asked only when it sent none).
    ''' </summary>
    Protected Overrides Function GetApplicants() As UserAss.Ass()
        Return m_term.GetApplicants()
    End Function
End Class
