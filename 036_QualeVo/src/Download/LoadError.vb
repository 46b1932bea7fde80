' Pairs an error number with its message text. LoadException keeps these in a table keyed by the
' number.
Namespace Download
Friend Class LoadError

    Private m_lNum As Integer
    Private m_sText As String
    Public Sub New(ByVal lNum As Integer, ByVal sText As String)
        m_lNum = lNum
        m_sText = sText
    End Sub

    Public ReadOnly Property num() As Integer
        Get
            Return m_lNum
        End Get
    End Property

    Public ReadOnly Property text() As String
        Get
            Return m_sText
        End Get
    End Property

End Class
End Namespace
