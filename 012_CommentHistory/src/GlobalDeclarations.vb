''' <summary>
''' The comment dialog of the program: one frmCmt, created on first use, that is hidden rather
''' than closed and filled again for each document (Init once, then SetData).
''' </summary>
Public Module GlobalDeclarations
    Private meFrmComment As frmCmt = Nothing

    Public ReadOnly Property frmComment() As frmCmt
        Get
            If meFrmComment Is Nothing Then meFrmComment = New frmCmt
            Return meFrmComment
        End Get
    End Property
End Module
