Imports SipServerComm

''' <summary>
''' A user's applicant group. Its applicants are loaded from the server when the node is opened and
''' again after IsLoaded was reset.
''' </summary>
Public Class UserAssGrpNode
    Inherits ModelInterfaces.Node

    Protected m_group As UserAss.UserAssGroup
    Protected m_isLoaded As Boolean

    Public Sub New(ByVal group As UserAss.UserAssGroup)
        m_group = group
    End Sub

    Public ReadOnly Property Group() As UserAss.UserAssGroup
        Get
            Return m_group
        End Get
    End Property

    Public Property IsLoaded() As Boolean
        Get
            Return m_isLoaded
        End Get
        Set(ByVal value As Boolean)
            m_isLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the children by the group's applicants on the server.
    ''' </summary>
    Public Sub Reload()
        Dim ass() As UserAss.Ass = m_group.GetAss()
        ClearChilds()
        For Each a As UserAss.Ass In ass
            AddChild(New AssNode(a))
        Next
        m_isLoaded = True
    End Sub

    ''' <summary>
    ''' Shows these applicants (a search's hits) until the group is opened and loads all of its own.
    ''' </summary>
    Public Sub SetChilds(ByVal ass() As UserAss.Ass)
        ClearChilds()
        For Each a As UserAss.Ass In ass
            AddChild(New AssNode(a))
        Next
        m_isLoaded = False
    End Sub

    Public Overrides Function GetValue(ByVal valueId As Integer) As Object
        If valueId = SipStdNode.Applicant Then Return m_group.Name
        Return Nothing
    End Function

    Public Overrides ReadOnly Property HasChilds() As Boolean
        Get
            Return Not m_isLoaded OrElse ChildCount > 0
        End Get
    End Property

    Public Overrides Sub LoadChilds()
        If Not m_isLoaded Then Reload()
    End Sub
End Class
