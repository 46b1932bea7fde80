Namespace Download.De
    ''' <summary>
    ''' Load exception that keeps the inherited error codes and adds one of its own, number 200.
    ''' </summary>
    Friend Class DeException
        Inherits LoadException

        Public Const DE_UNDEFINEDPROCESS As Integer = 200
        ''' <summary>
        ''' Message text registered under code 200; the #PARAM# marker is kept in the text as
        ''' written here.
        ''' </summary>
        Private Const DE_UNDEFINEDPROCESS_DESC As String = "Undefined process type #PARAM#."

        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Each constructor passes its arguments unchanged to the matching LoadException
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal lErr As Integer)
            MyBase.New(lErr)

        End Sub
        Public Sub New(ByVal lErr As Integer, ByVal oPat As LoadItem)
            MyBase.New(lErr, oPat)
        End Sub
        Public Sub New(ByVal lErr As Integer, ByVal oPat As LoadItem, ByVal iPgNo As Integer)
            MyBase.New(lErr, oPat, iPgNo)
        End Sub

        Protected Overrides Sub registerErrors()
            ' The base codes are registered first, and code 200 is added to them.
            MyBase.registerErrors()
            registerError(New LoadError(DE_UNDEFINEDPROCESS, DE_UNDEFINEDPROCESS_DESC))
        End Sub
    End Class
End Namespace
