''' <summary>
''' Wraps server-side option sets. ServerNetworkOptions and ServerUserOptions each pass their object
''' type to the ServerOptions base. Their typed properties map onto named string, number and Boolean
''' fields read through ValStr, ValNum and ValBool. ServerNetworkOptions can address a network by id
''' instead of a user, which switches the identity key and value it reports to the base.
''' ServerOptionList stores a list of integer pairs inside one string field of a ServerUserOptions,
''' in the form "a,b;c,d". Every ServerOptionList operation re-reads and rewrites that string, so
''' nothing is cached between calls.
''' </summary>
Public Class ServerNetworkOptions
    Inherits ServerOptions

    Private mNetworkId As Long = 0

    Public Sub New(ByVal usrId As Long)
        MyBase.New(usrId, ServerObject.Type.SBONetworkOptions)
    End Sub
    Public Sub New(ByVal usrId As Long, ByVal inSimpleItf As SimpleInterface)
        MyBase.New(usrId, inSimpleItf, ServerObject.Type.SBONetworkOptions)
    End Sub

    ''' <summary>
    ''' Network options are determined only be the networkId, not by the usrId
    ''' </summary>
    Public Sub New(ByVal inNetworkId As Long, ByVal isNetworkId As Boolean, ByVal inSimpleItf As SimpleInterface)
        ' The user id is passed as 0; with a positive network id, the identity switches to treeid
        ' below.
        MyBase.New(0, inSimpleItf, ServerObject.Type.SBONetworkOptions)
        mNetworkId = inNetworkId
    End Sub

    ''' <summary>
    ''' Key and value must agree. Both test mNetworkId &gt; 0, so a network id of 0 or less falls
    ''' back to usrid and the user id.
    ''' </summary>
    Protected Overrides Function GetIdentityKey() As String
        If mNetworkId > 0 Then
            Return "treeid"
        Else
            Return "usrid"
        End If
    End Function

    Protected Overrides Function GetIdentityVal() As String
        If mNetworkId > 0 Then
            Return mNetworkId.ToString
        Else
            Return meUsrId.ToString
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
    Public Overrides Property ForceUseNtwDistributedData() As Boolean
        Get
            Return Me.ValBool("ForceUseNtwDistributedData")
        End Get
        Set(ByVal value As Boolean)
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
End Class

Public Class ServerUserOptions
    Inherits ServerOptions

    Public Sub New(ByVal usrId As Long)
        MyBase.New(usrId, ServerObject.Type.SBOUserOptions)
    End Sub
    Public Sub New(ByVal usrId As Long, ByVal inSimpleItf As SimpleInterface)
        MyBase.New(usrId, inSimpleItf, ServerObject.Type.SBOUserOptions)
    End Sub
    ''' <summary>
    ''' An Integer property kept in the number field DefaultPubSgt.
    ''' </summary>
    Public Property DefaultPublicSegment() As Integer
        Get
            Return ValNum("DefaultPubSgt")
        End Get
        Set(ByVal value As Integer)
            ValNum("DefaultPubSgt") = value
        End Set
    End Property

    Public Overrides Property DownloadNetworkDistributedData() As Boolean
        Get
            Return Me.ValBool("DownloadNetworkDistributedData")
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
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
    Public Overrides Property InternServerServices() As String
        Get
            Return ValStr("InternServerServices")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerServices") = value
        End Set
    End Property
End Class

''' <summary>
''' Each list lives under the option name given to the constructor, so several lists can share one
''' ServerUserOptions.
''' </summary>
Public Class ServerOptionList
    Private mOptions As ServerUserOptions = Nothing
    Private meOptionName As String = ""
    Private initDone As Boolean = False

    ''' <summary>
    ''' One stored pair. Val1 acts as the key, since AddOption keeps it unique.
    ''' </summary>
    Public Class SvrOpt
        Public Val1 As Integer = 0
        Public Val2 As Integer = 0

        Public Sub New()
        End Sub

        Public Sub New(ByVal inVal1 As Integer, ByVal inVal2 As Integer)
            Val1 = inVal1
            Val2 = inVal2
        End Sub
    End Class

    Public Sub New(ByVal inOptions As ServerUserOptions, ByVal inOptionName As String)
        mOptions = inOptions
        meOptionName = inOptionName
    End Sub

    ''' <summary>
    ''' Removes any entry with the same Val1 first, so adding replaces instead of duplicating.
    ''' Example: on "1,2;3,4", AddOption(3, 7) leaves "1,2", then appends to give "1,2;3,7".
    ''' </summary>
    Public Sub AddOption(ByVal inVal1 As Integer, ByVal inVal2 As Integer)
        RemoveOption(inVal1)
        Dim oList() As SvrOpt = GetOptionList()
        Array.Resize(oList, oList.Length + 1)
        oList(oList.Length - 1) = New SvrOpt(inVal1, inVal2)
        SetFromList(oList)
    End Sub
    ''' <summary>
    ''' The string is rewritten only when a match exists; otherwise the stored text is left
    ''' untouched.
    ''' </summary>
    Public Sub RemoveOption(ByVal inVal1 As Integer)
        If ContainsOption(inVal1) Then
            Dim oOpt As SvrOpt
            Dim oList() As SvrOpt = GetOptionList()
            Dim lst As New List(Of SvrOpt)
            For Each oOpt In oList
                If oOpt.Val1 <> inVal1 Then
                    lst.Add(oOpt)
                End If
            Next
            SetFromList(lst.ToArray)
        End If
    End Sub

    ''' <summary>
    ''' Parses the whole stored string on every call.
    ''' </summary>
    Public Function ContainsOption(ByVal inVal1 As Integer) As Boolean
        Dim oOpt As SvrOpt
        For Each oOpt In GetOptionList()
            If oOpt.Val1 = inVal1 Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetOptionList() As SvrOpt()
        Return GetOptionListCol().ToArray
    End Function
    ''' <summary>
    ''' Empty segments are skipped, so an empty field or a stray ";" gives no entries. Each segment
    ''' needs two comma-separated integers: a missing second part makes helper(1) throw
    ''' IndexOutOfRangeException, and non-numeric text makes Convert.ToInt32 throw FormatException.
    ''' Parts after the second are ignored.
    ''' </summary>
    Public Function GetOptionListCol() As List(Of SvrOpt)
        Dim listStr As String = mOptions.ValStr(meOptionName)
        Dim options() As String = listStr.Split(";"c)
        Dim lst As New List(Of SvrOpt)
        For Each o As String In options
            If o.Length <> 0 Then
                Dim helper() As String = o.Split(","c)
                Dim sOpt As New SvrOpt
                sOpt.Val1 = Convert.ToInt32(helper(0))
                sOpt.Val2 = Convert.ToInt32(helper(1))
                lst.Add(sOpt)
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Every pair is prefixed with ";" and the leading one is trimmed off. For example, pairs (1,2)
    ''' and (3,7) give ";1,2;3,7", then "1,2;3,7". An empty list stores an empty string.
    ''' </summary>
    Private Sub SetFromList(ByVal lst() As SvrOpt)
        Dim newStr As String = ""
        Dim oOpt As SvrOpt
        For Each oOpt In lst
            newStr &= ";" & oOpt.Val1.ToString
            newStr &= "," & oOpt.Val2.ToString
        Next
        mOptions.ValStr(meOptionName) = newStr.Trim(";"c)
    End Sub
End Class
