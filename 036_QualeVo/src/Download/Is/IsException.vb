' Defines the image-server error codes 300, 301 and 302 as LoadException values and registers a
' description for each. The base class registers its own codes first. The offline-message
' description holds a #PARAM# placeholder. The constructors only forward the code, the load item
' and the page number to the base.
Namespace Download.Is
    Friend Class IsException
        Inherits LoadException

        'unexpected errors
        Public Const IS_TIMEOUT As Integer = 300
        Public Const IS_OFFLINEMESSAGE As Integer = 301
        Public Const IS_OFFLINE As Integer = 302

        Const IS_TIMEOUT_DESC = "ImageServer request failed. Reason: Timeout"
        Const IS_OFFLINEMESSAGE_DESC = "ImageServer request failed. Reason: #PARAM#"
        Const IS_OFFLINE_DESC = "ImageServer request failed. Reason: Server offline"

        Sub New()
            MyBase.New()
        End Sub
        Sub New(ByVal lErr As Integer)
            MyBase.New(lErr)
        End Sub
        Sub New(ByVal lErr As Integer, ByVal oPat As LoadItem)
            MyBase.New(lErr, oPat)
        End Sub
        Sub New(ByVal lErr As Integer, ByVal oPat As LoadItem, ByVal iPgNo As Int32)
            MyBase.New(lErr, oPat, iPgNo)
        End Sub

        Protected Overrides Sub registerErrors()
            MyBase.registerErrors()

            registerError(New LoadError(IS_TIMEOUT, IS_TIMEOUT_DESC))
            registerError(New LoadError(IS_OFFLINEMESSAGE, IS_OFFLINEMESSAGE_DESC))
            registerError(New LoadError(IS_OFFLINE, IS_OFFLINE_DESC))
        End Sub

    End Class
End Namespace
