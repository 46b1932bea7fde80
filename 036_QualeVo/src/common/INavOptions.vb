' Shared members wrap a late-bound COM component created from the ProgID "iNavOptions.Interface"
' and use it to read paths, numeric, boolean and string options, and the UI language. Every member
' except GetAssPath goes through getOptObj. getOptObj creates the component on first use and
' caches it in a static local for the rest of the process. If creation fails once, that failure is
' remembered and no later call retries. Without the component, the path getters fall back to
' folders under the application base directory and the option getters return the caller's default.
Namespace Common
    Class INavOptions

        Protected Shared Function getOptObj() As Object
            Static objOpt As Object = Nothing
            Static enabled As Boolean = True
            ' The enabled flag stops further CreateObject attempts after the first failure, so a
            ' missing component costs a single exception.
            If objOpt Is Nothing And enabled Then
                Try
                    objOpt = CreateObject("iNavOptions.Interface")
                Catch
                    enabled = False
                    Return Nothing
                End Try
            End If
            Return objOpt
        End Function

        Public Shared ReadOnly Property appPath As String
            Get
                Return GetAppPath()
            End Get
        End Property

        Public Shared ReadOnly Property constPath() As String
            Get
                Return GetConstPath()
            End Get
        End Property

        Public Shared ReadOnly Property tmpPath As String
            Get
                Return GetTempPath()
            End Get
        End Property

        Public Shared ReadOnly Property dataPath As String
            Get
                Return GetDataPath()
            End Get
        End Property


        ''' <summary>
        ''' There are three outcomes. A missing or throwing component gives the default sDef. A True
        ''' result gives the text read back from sPath after the call. A False result gives an empty
        ''' string rather than the default.
        ''' </summary>
        Private Shared Function GetAppPath() As String
            Dim sPath As String = ""
            Dim sDef As String
            Dim objOpt As Object
            sDef = System.AppDomain.CurrentDomain.BaseDirectory & "\\"

            objOpt = getOptObj()
            If (objOpt Is Nothing) Then GetAppPath = sDef : Exit Function

            Try
                If (objOpt.GetAppPath(sPath)) Then
                    GetAppPath = sPath
                Else
                    GetAppPath = ""
                End If
            Catch
                GetAppPath = sDef
            End Try
        End Function

        ''' <summary>
        ''' Same rules as GetAppPath, with the default pointing at a data subfolder of the base
        ''' directory.
        ''' </summary>
        Private Shared Function GetDataPath() As String
            Dim sPath As String = ""
            Dim sDef As String
            Dim objOpt As Object
            sDef = System.AppDomain.CurrentDomain.BaseDirectory & "\\data\\"

            objOpt = getOptObj()
            If (objOpt Is Nothing) Then GetDataPath = sDef : Exit Function

            Try
                If (objOpt.GetDataPath(sPath)) Then
                    GetDataPath = sPath
                Else
                    GetDataPath = ""
                End If
            Catch
                GetDataPath = sDef
            End Try
        End Function

        ''' <summary>
        ''' Same rules as GetAppPath, with the default pointing at a temp subfolder, which iNavTools
        ''' uses for its log files.
        ''' </summary>
        Private Shared Function GetTempPath() As String
            Dim sPath As String = ""
            Dim sDef As String
            Dim objOpt As Object
            sDef = System.AppDomain.CurrentDomain.BaseDirectory & "\\temp\\"

            objOpt = getOptObj()
            If (objOpt Is Nothing) Then GetTempPath = sDef : Exit Function

            Try
                If (objOpt.GetTempPath(sPath)) Then
                    GetTempPath = sPath
                Else
                    GetTempPath = ""
                End If
            Catch
                GetTempPath = sDef
            End Try
        End Function

        ''' <summary>
        ''' Same rules as GetAppPath, with the same default as the application path.
        ''' </summary>
        Private Shared Function GetConstPath() As String
            Dim sPath As String = ""
            Dim sDef As String
            Dim objOpt As Object
            sDef = System.AppDomain.CurrentDomain.BaseDirectory & "\\"

            objOpt = getOptObj()
            If (objOpt Is Nothing) Then GetConstPath = sDef : Exit Function

            Try
                If (objOpt.GetConstPath(sPath)) Then
                    GetConstPath = sPath
                Else
                    GetConstPath = ""
                End If
            Catch
                GetConstPath = sDef
            End Try
        End Function

        ''' <summary>
        ''' The write is dropped silently when the component is unavailable. There is no Try here,
        ''' so an error raised by the component reaches the caller.
        ''' </summary>
        Public Shared Sub SetOptValNum(ByVal sOpt As String, ByVal lValue As Integer)
            Dim objOpt As Object
            objOpt = getOptObj()

            If Not objOpt Is Nothing Then
                objOpt.SetOptNum(sOpt, lValue)
            End If
        End Sub

        Public Shared Sub SetOptValBool(ByVal sOpt As String, ByVal bValue As Boolean)
            Dim objOpt As Object
            objOpt = getOptObj()

            If Not objOpt Is Nothing Then
                objOpt.SetOptBool(sOpt, bValue)
            End If
        End Sub

        ''' <summary>
        ''' Gives an empty string without the component, and exceptions from GetCSrchPath are not
        ''' caught.
        ''' </summary>
        Public Shared Function GetCSearchPath() As String
            Dim objOpt As Object
            Dim sOpt As String = ""
            objOpt = getOptObj()
            If Not objOpt Is Nothing Then sOpt = objOpt.GetCSrchPath("", "")
            GetCSearchPath = sOpt
        End Function

        ''' <summary>
        ''' A missing component and any exception in the Try both give iDef. The late-bound result
        ''' is converted to Integer inside the Try, so a value that cannot convert also lands in the
        ''' Catch.
        ''' </summary>
        Public Shared Function GetOptValNum(ByRef optVal As String, ByVal iDef As Integer) As Integer
            Dim objOpt As Object
            objOpt = getOptObj()
            If (objOpt Is Nothing) Then GetOptValNum = iDef : Exit Function

            Try
                Return objOpt.GetOptNum(optVal)
            Catch
                GetOptValNum = iDef
            End Try
        End Function

        ''' <summary>
        ''' Same fallback rules as GetOptValNum, for a Boolean option.
        ''' </summary>
        Public Shared Function GetOptValBool(ByRef optVal As String, ByVal bDef As Boolean) As Boolean
            Dim objOpt As Object
            objOpt = getOptObj()
            If (objOpt Is Nothing) Then GetOptValBool = bDef : Exit Function

            Try
                Return objOpt.GetOptBool(optVal)
            Catch
                GetOptValBool = bDef
            End Try
        End Function

        ''' <summary>
        ''' Same fallback rules as GetOptValNum, for a string option.
        ''' </summary>
        Public Shared Function GetOptValStr(ByRef optVal As String, ByVal sDef As String) As String
            Dim objOpt As Object
            objOpt = getOptObj()
            If (objOpt Is Nothing) Then GetOptValStr = sDef : Exit Function

            Try
                Return objOpt.GetOptStr(optVal)
            Catch
                GetOptValStr = sDef
            End Try
        End Function

        '##ModelId=46C8D63B0203
        Public Shared Function getLanguage() As String
            ' das iNav-Sprachenformat ("de"; "en")
            Dim sLang As String
            ' Only "en" or "de", in any letter case, passes through unchanged; for example "DE" is
            ' returned as "DE". Anything else, a missing component, or a Nothing result (whose
            ' ToUpper throws) gives "en".
            Try
                Dim objOpt As Object = getOptObj()
                If (objOpt Is Nothing) Then Return "en"

                sLang = objOpt.getLanguage
                If sLang.ToUpper <> "EN" And sLang.ToUpper <> "DE" Then
                    Return "en"
                End If
                Return sLang
            Catch
                Return "en"
            End Try
        End Function


        Public Shared Function GetAssPath(ByVal inInavDbPath As String) As String
            Dim oDb As Object = Nothing
            Dim sResult As String = ""
            ' A separate component instance is created here instead of using getOptObj, so a
            ' failing CreateObject raises to the caller rather than falling back.
            oDb = CreateObject("iNavOptions.Interface")
            If (oDb.isOracle) Then
                sResult = oDb.GetAssPath(inInavDbPath)
            Else
                sResult = oDb.GetAssPath(inInavDbPath)
            End If
            GetAssPath = sResult

        End Function
    End Class

End Namespace
