Imports IxsaLix.Data
''' <summary>
''' interface for options
''' </summary>
''' <remarks></remarks>
Public Class SimpleInterface

#Region "singletone"
    Private Shared m_instance As SimpleInterface
    Private optLst As New OptionList(OptionList.DatabaseType.Options)
    Private initLst As New OptionList(OptionList.DatabaseType.Init)
    Private inavInitLst As New OptionList(OptionList.DatabaseType.InavInit)
    Private specOptLst As New OptionList(OptionList.DatabaseType.Specific)
    Private loginLst As New OptionList(OptionList.DatabaseType.Login)

    ''' <summary>
    ''' default interface to options in options database
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property [Default]() As SimpleInterface
        Get
            If m_instance Is Nothing Then
                m_instance = New SimpleInterface
            End If
            Return m_instance
        End Get
    End Property
    Private Sub New()
    End Sub

    Private Sub New(ByVal dbPath As String, ByVal t As OptionList.DatabaseType)
        Me.New(dbPath, "", t)
    End Sub
#End Region

    ''' <summary>
    ''' interface to database with password pw
    ''' </summary>
    ''' <param name="dbPath">path to database</param>
    ''' <param name="dbPw">password</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dbPath As String, ByVal dbPw As String, ByVal t As OptionList.DatabaseType)
        If t = OptionList.DatabaseType.Options Or t = OptionList.DatabaseType.SQLite3 Then
            optLst.SetDatabase(dbPath, dbPw)
        ElseIf t = OptionList.DatabaseType.Init Then
            initLst.SetDatabase(dbPath, dbPw)
        ElseIf t = OptionList.DatabaseType.InavInit Then
            inavInitLst.SetDatabase(dbPath, dbPw)
        ElseIf t = OptionList.DatabaseType.Specific Then
            specOptLst.SetDatabase(dbPath, dbPw)
        ElseIf t = OptionList.DatabaseType.Login Then
            loginLst.SetDatabase(dbPath, dbPw)
        End If
    End Sub
    ''' <summary>
    ''' access to specific options defined in config file
    ''' </summary>
    ''' <param name="optionName">name of options as defined in config file</param>
    ''' <value>true/false</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Property OptionBool(ByVal optionName As String) As Boolean
        Get
            Return optLst(optionName).ValBool
        End Get
        Set(ByVal value As Boolean)
            Dim optVal As New OptionValue(optionName, OptionType.Bool)
            optVal.ValBool = value

            optLst.SetOption(optVal)
        End Set
    End Property
    ''' <summary>
    ''' access to specific options defined in config file
    ''' </summary>
    ''' <param name="optionName">name of options as defined in config file</param>
    ''' <value>number value</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OptionNum(ByVal optionName As String) As Long
        Get
            Return optLst(optionName).ValNum
        End Get
        Set(ByVal inVal As Long)
            Dim optVal As New OptionValue(optionName, OptionType.Number)
            optVal.ValNum = inVal

            optLst.SetOption(optVal)
        End Set
    End Property

    ''' <summary>
    ''' access to specific options defined in config file
    ''' </summary>
    ''' <param name="optionName"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OptionInt(ByVal optionName As String) As Integer
        Get
            Return optLst(optionName).ValInt
        End Get
        Set(ByVal value As Integer)
            Dim optVal As New OptionValue(optionName, OptionType.Number)
            optVal.ValInt = value
            optLst.SetOption(optVal)
        End Set
    End Property

    ''' <summary>
    ''' access to specific options defined in config file
    ''' </summary>
    ''' <param name="optionName">name of options as defined in config file</param>
    ''' <value>string value</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OptionText(ByVal optionName As String) As String
        Get
            Return optLst(optionName).ValText
        End Get
        Set(ByVal inVal As String)
            Dim optVal As New OptionValue(optionName, OptionType.Text)
            optVal.ValText = inVal

            optLst.SetOption(optVal)
        End Set
    End Property

    Public Function SetLoginUsrNmePw(ByVal usrNme As String, ByVal pw As String) As Boolean
        Try

            Dim optValU As New OptionValue("usrNme", OptionType.Text)
            Dim optValPw As New OptionValue("pw", OptionType.Text)
            optValU.ValText = usrNme
            optValPw.ValText = pw

            loginLst.SetOption(optValU, optValPw)
            Return True
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function

    Public Function GetLoginUsrNmePw(ByRef lastUsr As String) As Hashtable
        Return loginLst.GetLoginUsrNmePwLst(lastUsr)
    End Function

    ''' <summary>
    ''' access to specific options defined in config file
    ''' </summary>
    ''' <param name="optionName">name of options as defined in config file</param>
    ''' <value>string value</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OptionMemo(ByVal optionName As String) As String
        Get
            Return optLst(optionName).ValText
        End Get
        Set(ByVal inVal As String)
            Dim optVal As New OptionValue(optionName, OptionType.Memo)
            optVal.ValText = inVal

            optLst.SetOption(optVal)
        End Set
    End Property
    ''' <summary>
    ''' access to init parameters
    ''' </summary>
    ''' <param name="optionName">name of external option</param>
    ''' <value>decimal value</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InitParamNum(ByVal optionName As String) As Integer
        Get
            Dim tempStr As String = initLst(optionName).ValText
            If IsNumeric(tempStr) Then
                Return Convert.ToInt32(tempStr)
            Else : Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' access to init parameters
    ''' </summary>
    ''' <param name="optionName">name of external option</param>
    ''' <value>boolean value</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InitParamBool(ByVal optionName As String) As Boolean
        Get
            Dim tempStr As String = initLst(optionName).ValText
            If tempStr.ToLower.Trim.Equals("true") Then
                Return True
            Else : Return False
            End If
        End Get
        Set(ByVal inVal As Boolean)
            Dim optVal As New OptionValue(optionName, OptionType.Text)
            If inVal Then
                optVal.ValText = "true"
            Else : optVal.ValText = "false"
            End If
            initLst.SetOption(optVal)
        End Set
    End Property
    ''' <summary>
    ''' access to init parameters
    ''' </summary>
    ''' <param name="optionName">name of external option</param>
    ''' <value>string value</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InitParam(ByVal optionName As String) As String
        Get
            Return initLst(optionName).ValText
        End Get
        Set(ByVal inVal As String)
            Dim optVal As New OptionValue(optionName, OptionType.Text)
            optVal.ValText = inVal
            initLst.SetOption(optVal)
        End Set
    End Property
    ''' <summary>
    ''' access to init parameters
    ''' </summary>
    ''' <param name="optionName">name of external option</param>
    ''' <value>string value</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InavInitParam(ByVal optionName As String) As String
        Get
            Return inavInitLst(optionName).ValText
        End Get
        Set(ByVal inVal As String)
            Dim optVal As New OptionValue(optionName, OptionType.Text)
            optVal.ValText = inVal
            inavInitLst.SetOption(optVal)
        End Set
    End Property

    Public ReadOnly Property SpecOption(ByVal optionName As String) As String
        Get
            Return specOptLst(optionName).ValText
        End Get
    End Property

    Public ReadOnly Property InavInitParamLng(ByVal optionName As String) As Long
        Get
            Return inavInitLst(optionName).ValNum
        End Get
    End Property
End Class
