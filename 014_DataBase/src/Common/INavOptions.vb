' Reads application paths and option values through a late-bound COM object created from the
' ProgID "iNavOptions.Interface", and falls back to fixed defaults when that object is missing or
' a call throws. getOptObj creates the object on first use and caches it. Every other shared
' member except GetAssPath goes through that cache. The path getters fall back to folders under
' the application base directory, the option getters return the default the caller passes, and the
' setters do nothing when the object is absent.
Namespace Common
Friend Class INavOptions
    Private Sub onimportControl()
    End Sub

    ''' <summary>
    ''' The Static locals keep their values across all calls to this shared function. After one
    ''' failed creation, bFlag stays False and no call tries again, so every caller gets Nothing and
    ''' takes its own fallback.
    ''' </summary>
    Protected Shared Function getOptObj() As Object
        Static bFlag As Boolean = True
        Static iOptions As Object

        ' Before the first call iOptions is Nothing and bFlag is True, so creation is tried. Once
        ' the object exists, later calls return the cached instance without creating a new one.
        If iOptions Is Nothing And bFlag Then
            Try
                iOptions = CreateObject("iNavOptions.Interface")
            Catch
                bFlag = False
                Return Nothing
            End Try
        End If

        Return iOptions
    End Function

    Public Shared ReadOnly Property appPath() As String
        Get
            Return GetAppPath()
        End Get
    End Property

    Public Shared ReadOnly Property constPath() As String
        Get
            Return GetConstPath()
        End Get
    End Property

    Public Shared ReadOnly Property tmpPath() As String
        Get
            Return GetTempPath()
        End Get
    End Property

    Public Shared ReadOnly Property dataPath() As String
        Get
            Return GetDataPath()
        End Get
    End Property

    Private Shared Function GetAppPath() As String
        Dim sPath As String = ""
        Dim iOptions As Object
        ' VB does not treat a backslash as an escape character, so both backslashes of the literal
        ' are appended to the base directory as written.
        Dim sDefPath As String = AppDomain.CurrentDomain.BaseDirectory & "\\"

        iOptions = getOptObj()
        If iOptions Is Nothing Then
            Return sDefPath
        End If

        Try
            ' The object reports the path through its argument and returns a truth value. sPath is
            ' only returned when that value is True.
            If iOptions.GetAppPath(sPath) Then
                Return sPath
            End If
        Catch
            ' An exception from the call, for example when the object has no such member, falls
            ' back to the default path.
            Return sDefPath
        End Try

        ' When the call returns False, the result is an empty string rather than sDefPath. The
        ' other three path getters follow the same pattern.
        Return ""
    End Function

    Private Shared Function GetDataPath() As String
        Dim sPath As String = ""
        Dim iOptions As Object
        Dim sDefPath As String = AppDomain.CurrentDomain.BaseDirectory & "\\data\\"

        iOptions = getOptObj()
        If iOptions Is Nothing Then
            Return sDefPath
        End If

        Try
            If iOptions.GetDataPath(sPath) Then
                Return sPath
            End If
        Catch
            Return sDefPath
        End Try

        Return ""
    End Function

    Private Shared Function GetTempPath() As String
        Dim sPath As String = ""
        Dim iOptions As Object
        Dim sDefPath As String = AppDomain.CurrentDomain.BaseDirectory & "\\temp\\"

        iOptions = getOptObj()
        If iOptions Is Nothing Then
            Return sDefPath
        End If

        Try
            If iOptions.GetTempPath(sPath) Then
                Return sPath
            End If
        Catch
            Return sDefPath
        End Try

        Return ""
    End Function

    Private Shared Function GetConstPath() As String
        Dim sPath As String = ""
        Dim iOptions As Object
        Dim sDefPath As String = AppDomain.CurrentDomain.BaseDirectory & "\\"

        iOptions = getOptObj()
        If iOptions Is Nothing Then
            Return sDefPath
        End If

        Try
            If iOptions.GetConstPath(sPath) Then
                Return sPath
            End If
        Catch
            Return sDefPath
        End Try

        Return ""
    End Function

    Public Shared Sub SetOptValNum(ByVal sOpt As String, ByVal lValue As Integer)
        Dim iOptions As Object = getOptObj()
        If iOptions Is Nothing Then
            'OK, on se débrouille...
            Return
        End If

        ' Unlike the getters, this call has no Try block, so an exception raised by the object
        ' reaches the caller.
        iOptions.SetOptNum(sOpt, lValue)
    End Sub

    Public Shared Sub SetOptValBool(ByVal sOpt As String, ByVal bValue As Boolean)
        Dim iOptions As Object = getOptObj()
        If iOptions Is Nothing Then
            'OK, on se débrouille...
            Return
        End If

        iOptions.SetOptBool(sOpt, bValue)
    End Sub

    Public Shared Function GetCSearchPath() As String
        Dim iOptions As Object
        Dim sPath As String = ""

        iOptions = getOptObj()
        If iOptions IsNot Nothing Then
            ' This method has no exception handling. It returns an empty string only when the
            ' object is unavailable.
            sPath = iOptions.GetCSrchPath("", "")
        End If

        Return sPath
    End Function

    Public Shared Function GetOptValNum(ByRef optVal As String, ByVal iDef As Integer) As Integer
        'GetOptValNum
        Dim iOptions As Object = getOptObj()
        If iOptions Is Nothing Then
            'OK, on se débrouille...
            Return iDef
        End If
        Try
            ' The late-bound result is converted to Integer on return. A conversion failure is
            ' caught as well and yields iDef.
            Return iOptions.GetOptNum(optVal)
        Catch
            Return iDef
        End Try
    End Function

    Public Shared Function GetOptValBool(ByRef optVal As String, ByVal bDef As Boolean) As Boolean
        Dim iOptions As Object = getOptObj()
        If iOptions Is Nothing Then
            Return bDef
        End If

        Try
            Return iOptions.GetOptBool(optVal)
        Catch
            Return bDef
        End Try
    End Function

    Public Shared Function GetOptValStr(ByRef optVal As String, ByVal sDef As String) As String
        Dim iOptions As Object = getOptObj()
        If iOptions Is Nothing Then
            Return sDef
        End If

        Try
            Return iOptions.GetOptStr(optVal)
        Catch
            Return sDef
        End Try

    End Function

    '
    ' Description: returns the two digit language code given by
    ' iNavOptions.Interface, or "en" if it is not available
    '
    Public Shared Function getLanguage() As String
        Dim iOptions As Object = getOptObj()

        If iOptions Is Nothing Then
            Return "en"
        End If

        Try
            Return iOptions.getLanguage()
        Catch
            Return "en"
        End Try
    End Function

    Public Shared Function GetAssPath(ByVal inInavDbPath As String) As String
        Dim iOptions As Object = Nothing
        Dim ret As String = ""

        ' A new object is created on every call instead of using the cached one. There is no
        ' fallback here, so a failure to create the object, or a Nothing result, surfaces as an
        ' exception to the caller.
        iOptions = CreateObject("iNavOptions.Interface")

        If iOptions.isOracle Then
            ret = iOptions.GetAssPath(inInavDbPath)
        Else
            ret = iOptions.GetAssPath(inInavDbPath)
        End If

        Return ret

    End Function
End Class
End Namespace
