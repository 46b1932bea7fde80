Imports SipServerComm

''' <summary>
''' One applicant (auid) under a term or a group.
''' </summary>
Public Class AssNode
    Inherits ModelInterfaces.Node

    Protected m_ass As UserAss.Ass

    Public Sub New(ByVal ass As UserAss.Ass)
        m_ass = ass
    End Sub

    Public ReadOnly Property Ass() As UserAss.Ass
        Get
            Return m_ass
        End Get
    End Property

    ''' <summary>
    ''' Returns the applicant's name for the column with id SipStdNode.Applicant and its IsRel
    ''' answer for ValueType.Related; any other id gives Nothing, which NodeComparer in the tree
    ''' sorts as an empty text.
    ''' </summary>
    Public Overrides Function GetValue(ByVal valueId As Integer) As Object
        Select Case valueId
            Case SipStdNode.Applicant
                Return m_ass.Name
            Case ValueType.Related
                Return m_ass.IsRel()
        End Select
        Return Nothing
    End Function
End Class
