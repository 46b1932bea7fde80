Imports SipServerComm

''' <summary>
''' A partner term under a found term: its name and the families both share.
''' </summary>
Public Class SplittedSipStdPartnerChildNode
    Inherits ModelInterfaces.Node

    Protected m_ref As UserAss.SipStdRef

    Public Sub New(ByVal ref As UserAss.SipStdRef)
        m_ref = ref
    End Sub

    Public ReadOnly Property Ref() As UserAss.SipStdRef
        Get
            Return m_ref
        End Get
    End Property

    Public Overrides Function GetValue(ByVal valueId As Integer) As Object
        Select Case valueId
            Case SipStdNode.Applicant
                Return m_ref.AssTerm.Name
            Case SipStdNode.FamTotal
                Return m_ref.SharedFamCnt
            Case ValueType.Related
                Return m_ref.AssTerm.IsRel()
        End Select
        Return Nothing
    End Function
End Class
