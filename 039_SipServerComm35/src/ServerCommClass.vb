''' <summary>
''' Serves as a base class that keeps a server interface and a user id for derived classes. The
''' parameterless constructor and the user-id-only constructor create their own SimpleInterface. The
''' parameterless constructor leaves the id at 0, so CheckUsrId throws until UserId is set to a
''' positive value. The UserId setter narrows a Long with CInt, which throws OverflowException above
''' the Int32 range. CheckStatus walks the current table from the cursor's present row. It throws
''' with that row's status text at the first row whose status differs, leaving the cursor on that
''' row.
''' </summary>
Public Class ServerCommClass
    Protected m_userId As Integer
    Protected m_svr As SimpleInterface

    Public Sub New(ByVal simpleItf As SimpleInterface, ByVal usrId As Integer)
        m_svr = simpleItf
        m_userId = usrId
    End Sub

    Public Sub New(ByVal usrId As Integer)
        m_svr = New SimpleInterface
        m_userId = usrId
    End Sub

    Public Sub New()
        m_svr = New SimpleInterface
    End Sub

    Public Property UserId As Long
        Get
            Return m_userId
        End Get
        Set(ByVal value As Long)
            m_userId = CInt(value)
        End Set
    End Property

    Protected Sub CheckUsrId()
        If m_userId <= 0 Then
            Throw New InvalidOperationException("Invalid UserId " & m_userId.ToString & " (UserId not set?)")
        End If
    End Sub

    Protected Sub CheckStatus(ByVal xml As IxsaLix.Data.XML.Manager, ByVal status As String)
        'check status
        Do Until xml.EOF
            Dim mystat As String = xml.ValStr("status")
            If mystat <> status Then Throw New Exception(mystat)
            xml.MoveNext()
        Loop
    End Sub

End Class
