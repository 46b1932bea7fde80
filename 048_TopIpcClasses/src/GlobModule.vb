''' <summary>
''' Creates one shared GlobalDeclarations instance the first time Glob is read, and returns that
''' same instance on every later read.
''' </summary>
Module GlobModule
    Private _glob As GlobalDeclarations
    Public ReadOnly Property Glob As GlobalDeclarations
        Get
            If _glob Is Nothing Then _glob = New GlobalDeclarations
            Return _glob
        End Get
    End Property
End Module
