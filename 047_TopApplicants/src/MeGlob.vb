''' <summary>
''' Creates one GlobalDeclarations on first Glob access, then returns that same instance.
''' </summary>
Module MeGlob
    Private m_glob As GlobalDeclarations

    Public ReadOnly Property Glob() As GlobalDeclarations
        Get
            If m_glob Is Nothing Then m_glob = New GlobalDeclarations
            Return m_glob
        End Get
    End Property
End Module
