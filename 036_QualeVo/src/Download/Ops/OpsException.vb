Namespace Download.Ops
    Friend Class OpsException
        Inherits LoadException
        Private m_sOpsType As String
        ''' <summary>
        ''' Codes 100 to 102 are registered after the base class errors.
        ''' </summary>
        Public Const OPS_SOAPSENDERROR As Integer = 100
        Public Const OPS_GENERICERROR As Integer = 101
        Public Const OPS_WRONGDOCUMENT As Integer = 102

        Private Const OPS_SOAPSENDERROR_DESC As String = "SOAP request could not be send. Reason: #PARAM#"
        ''' <summary>
        ''' #TYPE# is replaced in getErrDesc with errType.
        ''' </summary>
        Private Const OPS_GENERICERROR_DESC As String = "Ops returned error #TYPE#: " & vbCrLf & "#PARAM#"
        Private Const OPS_WRONGDOCUMENT_DESC As String = "Got the wrong document for #PARAM#. Thread mix."

        ''' <summary>
        ''' Each constructor forwards its arguments unchanged to the matching LoadException
        ''' constructor; the overloads differ only in whether an error code, a LoadItem and a page
        ''' number are passed.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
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
            ' The base errors are registered first, then each OPS code is paired with its
            ' description text, so the OPS codes share one lookup with the base codes.
            MyBase.registerErrors()
            registerError(New LoadError(OPS_SOAPSENDERROR, OPS_SOAPSENDERROR_DESC))
            registerError(New LoadError(OPS_GENERICERROR, OPS_GENERICERROR_DESC))
            registerError(New LoadError(OPS_WRONGDOCUMENT, OPS_WRONGDOCUMENT_DESC))
        End Sub
        Public Property errType() As String
            Get
                Return m_sOpsType
            End Get
            Set(ByVal Value As String)
                ' Changing the type clears m_bWasReported, so the changed error is reported again.
                m_sOpsType = Value
                m_bWasReported = False
            End Set
        End Property
        Protected Overrides Function getErrDesc() As String
            ' Only #TYPE# is replaced here; any other placeholder, such as #PARAM#, is left to the
            ' base text. For OPS_GENERICERROR with errType "X", the result starts "Ops returned
            ' error X: " followed by a line break.
            Dim sRet As String = MyBase.getErrDesc()
            sRet = Replace(sRet, "#TYPE#", m_sOpsType)
            Return sRet
        End Function
    End Class
End Namespace
