' Exception types with fixed default messages, for a missing init call, a missing object and
' missing or invalid data.
Namespace Exceptions
    Public Class SipNotInitializedException
        Inherits Exception

        Public Sub New()
            ' Each type's parameterless constructor supplies a fixed uppercase message, and the
            ' other constructor passes the caller's text through unchanged.
            MyBase.New("SUB INIT WAS NOT CALLED | YOU MUST CALL SUB INIT FIRST")
        End Sub

        Public Sub New(ByVal msg As String)
            MyBase.New(msg)
        End Sub
    End Class

    Public Class SipNullReferenceException
        Inherits Exception
        Public Sub New()
            MyBase.New("OBJECT NOT SET (NULL)")
        End Sub
        Public Sub New(ByVal msg As String)
            MyBase.New(msg)
        End Sub
    End Class

    Public Class SipInvalidDataException
        Inherits Exception
        Public Sub New()
            MyBase.New("INVALID DATA SET OR DATA NOT SET")
        End Sub
        Public Sub New(ByVal msg As String)
            MyBase.New(msg)
        End Sub
    End Class
End Namespace
