' Server-stored network options built on ServerOptions with the network options request type,
' keyed either by user id or by a network id. The constructor with isNetworkId stores mNetworkId
' and passes user id 0 to the base. GetIdentityKey and GetIdentityVal then switch the identity
' field from "usrid" to "treeid". The overridden properties read and write named values through
' the base ValStr, ValBool and DefValBool. The shared NetworkOptions accessor throws while
' g_ntwOptions is Nothing.
#Region " Imports "

#End Region

Public Class ServerNetworkOptions
    Inherits ServerOptions

    Private Shared g_ntwOptions As ServerNetworkOptions

    Public Shared ReadOnly Property NetworkOptions() As ServerNetworkOptions
        Get
            If g_ntwOptions Is Nothing Then Throw New InvalidOperationException("Options have not been initialised")

            Return g_ntwOptions
        End Get
    End Property

#Region " Members "

    ''' <summary>
    ''' A value above 0 selects network mode for the identity key and value.
    ''' </summary>
    Private mNetworkId As Int64 = 0

#End Region

#Region " Constructors "

    Public Sub New(ByVal usrId As Int64)
        ' The user id is narrowed with CInt, which throws OverflowException for ids outside the
        ' Int32 range; the other constructors pass it on as Int64.
        MyBase.New(CInt(usrId), ServerObject.Type.SBONetworkOptions)
    End Sub

    Public Sub New(ByVal usrId As Int64, ByVal inSimpleItf As SimpleInterface)
        MyBase.New(usrId, inSimpleItf, ServerObject.Type.SBONetworkOptions)
    End Sub

    ''' <summary>
    ''' Network mode depends only on inNetworkId being above 0. With 0 or less, the identity falls
    ''' back to "usrid" with the base user id 0.
    ''' </summary>
    Public Sub New(ByVal inNetworkId As Int64, ByVal isNetworkId As Boolean, ByVal inSimpleItf As SimpleInterface)
        MyBase.New(0, inSimpleItf, ServerObject.Type.SBONetworkOptions)

        mNetworkId = inNetworkId
    End Sub

#End Region

#Region " Properties "

    Protected Overrides Function GetIdentityKey() As String
        ' Paired with GetIdentityVal: both test mNetworkId the same way, so the key and the value
        ' always describe the same identity.
        If mNetworkId > 0 Then
            Return "treeid"
        Else
            Return "usrid"
        End If
    End Function

    Protected Overrides Function GetIdentityVal() As String
        If mNetworkId > 0 Then
            Return mNetworkId.ToString()
        Else
            Return meUsrId.ToString()
        End If
    End Function

    Public Overrides Property InternServerOption() As String
        Get
            Return ValStr("InternServerOption")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerOption") = value
        End Set
    End Property

    Public Overrides Property InternServerAdr() As String
        Get
            Return ValStr("InternServerAdr")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerAdr") = value
        End Set
    End Property

    Public Overrides Property InternDbFilePath() As String
        Get
            Return ValStr("InternDbFilePath")
        End Get
        Set(ByVal value As String)
            ValStr("InternDbFilePath") = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads through DefValBool while the setter writes through ValBool, unlike the
    ''' string properties, which use ValStr both ways.
    ''' </summary>
    Public Overrides Property ForceUseNtwDistributedData() As Boolean
        Get
            Return DefValBool("ForceUseNtwDistributedData")
        End Get
        Set(ByVal value As Boolean)
            ValBool("ForceUseNtwDistributedData") = value
        End Set
    End Property

    Public Overrides Property InternServerServices() As String
        Get
            Return ValStr("InternServerServices")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerServices") = value
        End Set
    End Property

#End Region

End Class
