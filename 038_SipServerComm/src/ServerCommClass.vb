''' <summary>
''' Base for server communication classes. It keeps a user id and a SimpleInterface in protected
''' fields for subclasses, and provides two guards that throw: one when the user id is unset, and
''' one when a response row carries an unexpected status.
''' </summary>
Public Class ServerCommClass

    Protected m_userId As Int32
    Protected m_svr As New SimpleInterface

    Public Sub New(ByVal simpleItf As SimpleInterface, ByVal usrId As Int32)
        m_svr = simpleItf
        m_userId = usrId
    End Sub

    Public Sub New(ByVal usrId As Int32)
        m_userId = usrId
    End Sub

    Public Sub New()
    End Sub

    Public Property UserId() As Long
        Get
            Return m_userId
        End Get
        Set(ByVal value As Long)
            m_userId = value
        End Set
    End Property

    Protected Sub CheckUsrId()
        If m_userId <= 0 Then
            Throw New InvalidOperationException("Invalid UserId " & m_userId.ToString & " (UserId not set?)")
        End If
    End Sub

    ''' <summary>
    ''' Checks rows from the current one to the end and throws with the first status that differs
    ''' from the expected one. On success the cursor is left at EOF.
    ''' </summary>
    Protected Sub CheckStatus(ByVal xml As IxsaLix.Data.XML.Manager, ByVal status As String)
        Do Until xml.EOF
            Dim s As String = xml.ValStr("status")
            If s <> status Then
                Throw New Exception(s)
            End If
            xml.MoveNext()
        Loop
    End Sub

End Class
