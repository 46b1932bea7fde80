' Exception for failed loads that carries an error number, the affected LoadItem, an optional page
' number and named extra values. Message is looked up in a per-instance table of LoadError
' entries, which registerErrors fills during construction. Any #PARAM# in the text is replaced by
' the last value written to param. Writing num or param clears wasReported, so a changed error is
' reported again.
Imports QualeVo.common
Imports QualeVo.Download

Namespace Download
Friend Class LoadException
    Inherits System.Exception

    Protected m_sParam As String
    Protected m_lNum As Integer
    Protected m_bWasReported As Boolean

    Protected m_oPat As LoadItem

    Protected m_iPgNo As Integer
    Protected m_cParams As Hashtable

    ''' <summary>
    ''' Maps error number to LoadError. It is filled anew for every instance.
    ''' </summary>
    Protected m_oErrors As Hashtable


    ''' <summary>
    ''' #PARAM# is the marker that getErrDesc replaces with the text from param.
    ''' </summary>
    Private Const ERR_REQUESTEDDOCNOTFOUND_DESC As String = "Requested document #PARAM# not found."
    Private Const ERR_REQUESTEDPAGENOTFOUND_DESC As String = "Requested page not found: #PARAM#"
    Private Const ERR_REQUESTFAILED_DESC As String = "Server request failed. #PARAM#"

    Public Sub New()
        m_cParams = New Hashtable
        m_oErrors = New Hashtable

        m_lNum = 0
        ' -1 means no page. The (lErr, oPat) constructor leaves the page at 0, and isPageLoad is
        ' False in both cases.
        m_iPgNo = -1

        registerErrors()
    End Sub
    Public Sub New(ByVal lErr As Integer, ByVal oPat As LoadItem)
        m_cParams = New Hashtable
        m_oErrors = New Hashtable

        m_lNum = lErr
        m_oPat = oPat

        registerErrors()
    End Sub
    Public Sub New(ByVal lErr As Integer, ByVal oPat As LoadItem, ByVal iPgNo As Integer)
        m_cParams = New Hashtable
        m_oErrors = New Hashtable

        m_lNum = lErr
        m_oPat = oPat
        m_iPgNo = iPgNo

        registerErrors()
    End Sub
    Public Sub New(ByVal lErr As Integer)
        m_cParams = New Hashtable
        m_oErrors = New Hashtable

        m_lNum = 0
        m_iPgNo = -1

        registerErrors()

        ' Set through the property after registerErrors, which also clears wasReported.
        num = lErr

    End Sub

    ''' <summary>
    ''' Registers the four base codes. It is overridable so a derived class can add its own numbers,
    ''' and a number registered twice makes registerError throw.
    ''' </summary>
    Protected Overridable Sub registerErrors()
        registerError(New LoadError(ERR_NONE, ""))
        registerError(New LoadError(ERR_REQUESTEDDOCNOTFOUND, ERR_REQUESTEDDOCNOTFOUND_DESC))
        registerError(New LoadError(ERR_REQUESTEDPAGENOTFOUND, ERR_REQUESTEDPAGENOTFOUND_DESC))
        registerError(New LoadError(ERR_REQUESTFAILED, ERR_REQUESTFAILED_DESC))
    End Sub
    Protected Sub registerError(ByVal oErr As LoadError)
        Dim oTls As New iNavTools

        ' Error numbers must be unique within one instance's table.
        If m_oErrors.ContainsKey(oErr.num) Then
            oTls.ThrowException("Error already registered. Propably two errors with the same error number.")
        End If

        m_oErrors.Add(oErr.num, oErr)
    End Sub

    Public Const ERR_BASE As Integer = 0
    Public Const ERR_OPS As Integer = 100
    Public Const ERR_DE As Integer = 200

    Public Const ERR_NONE As Integer = 0
    Public Const ERR_REQUESTEDDOCNOTFOUND As Integer = 1
    Public Const ERR_REQUESTEDPAGENOTFOUND As Integer = 2
    Public Const ERR_REQUESTFAILED As Integer = 3
    ''' <summary>
    ''' Decryption of the loaded data failed. No loader of this version raises it.
    ''' </summary>
    Public Const LD_ERROR_CRYPTO As Integer = 4

    Public Property pgno() As Integer
        Get
            pgno = m_iPgNo
        End Get
        Set(ByVal value As Integer)
            m_iPgNo = value
        End Set
    End Property
    Public Property pat() As LoadItem
        Get
            pat = m_oPat
        End Get
        Set(ByVal value As LoadItem)
            m_oPat = value
        End Set
    End Property
    Public WriteOnly Property param() As String
        Set(ByVal value As String)
            m_sParam = value
            m_bWasReported = False
        End Set
    End Property
    Public Property num() As Integer
        Get
            num = m_lNum
        End Get
        Set(ByVal value As Integer)
            m_lNum = value
            m_bWasReported = False
        End Set
    End Property
    Public Property wasReported() As Boolean
        Get
            wasReported = m_bWasReported
        End Get
        Set(ByVal value As Boolean)
            m_bWasReported = value
        End Set
    End Property

    Public ReadOnly Property isPageLoad() As Boolean
        Get
            ' Only page numbers from 1 up count as a page load. Both 0 and -1 give False.
            Return m_iPgNo > 0
        End Get
    End Property

    Public Overrides ReadOnly Property Message() As String
        Get
            Return getErrDesc()
        End Get
    End Property

    ''' <summary>
    ''' Looks up the current number and substitutes param. For example, num=1 with param "X1" gives
    ''' "Requested document X1 not found.". Throws if the number was never registered.
    ''' </summary>
    Protected Overridable Function getErrDesc() As String
        Dim oTls As New iNavTools
        Dim oErr As LoadError
        Dim sRes As String

        If Not m_oErrors.ContainsKey(m_lNum) Then
            oTls.ThrowException("Error not registered")
        End If

        oErr = m_oErrors.Item(m_lNum)
        sRes = oErr.text()

        sRes = Replace(sRes, "#PARAM#", m_sParam)

        getErrDesc = sRes
    End Function

    ''' <summary>
    ''' Stores the value under the name, replacing any entry already there.
    ''' </summary>
    Public Sub addInformation(ByRef sName As String, ByRef oValue As VariantObject)
        If m_cParams.Contains(sName) Then m_cParams.Remove(sName)
        m_cParams.Add(sName, oValue)
    End Sub

    Public Function getInformation(ByRef sName As String) As VariantObject
        ' Returns Nothing when no value was stored under the name.
        If m_cParams.Contains(sName) Then Return m_cParams.Item(sName) Else Return Nothing
    End Function

End Class
End Namespace
