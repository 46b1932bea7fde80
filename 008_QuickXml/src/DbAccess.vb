' Buffers table rows and writes them to a database through a Connector, with a separate AIFillOra
' path when the connection is Oracle. Init connects and decides the mode. For each table, a caller
' runs OpenTab, then AddNew followed by SetValue calls for each row, then CloseTab, wrapped in
' BeginTrans with CommitTrans or RollbackTrans, and CloseDb at the end. SetValue passes every
' value through FormatValue, which uses the column types of the open recordset sipRs to convert
' the value or drop it. On the buffered paths, rows stay in memory until CloseTab or UpdateTab
' sends them all in one ArrayInsert.
Imports IxsaLix.Data.Database
Imports IxsaLix.Diagnostics
Public Class DbAccess
    ''' <summary>
    ''' Progress marker: many steps store a number here before they run, so after a failure it shows
    ''' how far the last call got. It is never set back to 0.
    ''' </summary>
    Public ErrorId As Long = 0
    Private oraFill As AIFillOra
    Public sipDb As Connector
    Private sipRs As RecordSet
    ''' <summary>
    ''' Rows waiting for ArrayInsert. Each AddNew appends a fresh RSValueList, and later SetValue
    ''' calls fill that same object through actValLst.
    ''' </summary>
    Private rowValues As New List(Of RSValueList)
    Private actValLst As RSValueList
    Private dteFieldCol As Collection
    ''' <summary>
    ''' Set per table in OpenTab from DoWithAdo. On Oracle connections it chooses between the
    ''' buffered recordset path and oraFill.
    ''' </summary>
    Private adoInsert As Boolean
    ''' <summary>
    ''' Inside this class, this field hides the module-level isOra of QuickXmlGlob, so only Init
    ''' sets it.
    ''' </summary>
    Private isOra As Boolean
    Private oNme, oPw, oDb As String
    Private lstTabNme As String = ""
    Public ReadOnly Property LastTableName As String
        Get
            Return lstTabNme
        End Get
    End Property
    Public Sub Init(ByVal iDbPath As String)
        Dim strFile As String
        On Error GoTo ErrorExit
        sipDb = New Connector
        oraFill = New AIFillOra
        ' When GetOraPar returns True, the connection is treated as Oracle and the three fields
        ' passed to it go on to oraFill.Init. Both branches connect sipDb with the same path.
        If SipConnection.GetOraPar(iDbPath, oNme, oPw, oDb) Then
            sipDb.Connect(iDbPath)
            oraFill.Init(oNme, oPw, oDb)
            isOra = True
        Else
            sipDb.Connect(iDbPath)
        End If
        Exit Sub
ErrorExit:
        ErrorReporting.ReportError(Err.GetException())
    End Sub
    Public Sub OpenTab(ByVal tabNme As String)
        On Error GoTo ErrorExit
        ' UpdateTab runs while lstTabNme still names the previous table, so Oracle rows buffered
        ' for that table are inserted there and not into the new one. Errors anywhere in OpenTab
        ' end it without any report.
        UpdateTab()
        dteFieldCol = New Collection
        lstTabNme = tabNme
        If isOra Then
            adoInsert = DoWithAdo(tabNme)
            If adoInsert Then

                sipRs = sipDb.GetRecordSet(tabNme)
                rowValues.Clear()
            Else
                oraFill.OpenTab(tabNme, 1000)
                ' sipRs is loaded on this path too, because FormatValue needs its column types
                ' even when rows go through oraFill.
                AddOraParams(tabNme)
            End If
        Else
            ErrorId = 1
            sipRs = sipDb.GetRecordSet(tabNme)
            ' Rows that CloseTab has not yet sent for the previous table are discarded by this
            ' Clear, so CloseTab must come before the next OpenTab.
            rowValues.Clear()
        End If
        Exit Sub
ErrorExit:
    End Sub
    Public Sub CloseTab(ByVal inTabName As String)
        ' Acts only when the names match after trimming and lower-casing, e.g. " Title " matches
        ' "title". A different name leaves the buffer untouched.
        If inTabName.Trim.ToLower.Equals(lstTabNme.Trim.ToLower) Then
            If Not sipRs Is Nothing Then
                If rowValues.Count > 0 Then
                    Try
                        ErrorId = 2
                        ' On failure the error is reported and rethrown before the Clear below
                        ' runs, so the rows stay buffered.
                        Me.sipRs.ArrayInsert(Me.lstTabNme, rowValues.ToArray)
                    Catch ex As Exception
                        ErrorReporting.ReportError(ex)
                        Throw ex
                    End Try
                End If
            End If
            rowValues.Clear()
        End If
    End Sub
    Public Sub AddNew()
        On Error GoTo ErrorExit
        If isOra Then
            If adoInsert Then
                ' The list joins rowValues at once, and SetValue calls made before the next AddNew
                ' fill it in place.
                actValLst = New RSValueList
                rowValues.Add(actValLst)
            Else
                oraFill.AddNew()
            End If
        Else
            ' Oracle does not take the want to have same sequence numbers
            ' so an access db must be used to take message ids into the table
            actValLst = New RSValueList
            ErrorId = 3
            rowValues.Add(actValLst)
        End If
        Exit Sub
ErrorExit:
    End Sub
    Public Sub SetValue(ByVal atNme As String, ByVal val As Object)
        Dim formatIsOk As Boolean = False
        ' Errors, such as calling before AddNew has created actValLst, are reported and the value
        ' is lost. Nothing is rethrown.
        Try
            ErrorId = 6
            Dim retVl As Object = FormatValue(atNme, val, formatIsOk)
            ' FormatValue clears formatIsOk for blank text and returns DBNull for unknown columns
            ' or failed conversions. In both cases the attribute is left out of the row.
            If Not formatIsOk Then
                Exit Sub
            End If
            If retVl Is DBNull.Value Then
                Exit Sub
            End If
            ErrorId = 14
            If isOra Then
                If adoInsert Then
                    actValLst.Add(atNme, New RSKeyValue(atNme, retVl))
                Else
                    oraFill.SetVal(atNme, retVl)

                End If
            Else
                ' IsDate is also True for a string that parses as a date, so on non-Oracle
                ' connections such text is stored as a DateTime.
                If IsDate(retVl) Then
                    Dim vDate As DateTime
                    vDate = retVl
                    'ADO automatich appends :00 seconds
                    ErrorId = 4
                    actValLst.Add(atNme, New RSKeyValue(atNme, vDate))
                Else
                    ErrorId = 5
                    actValLst.Add(atNme, New RSKeyValue(atNme, retVl))
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Public Sub UpdateTab()
        Try
            ' Flushes only on the Oracle buffered path; non-Oracle rows are sent by CloseTab. An
            ' insert failure is reported without rethrow and skips the Clear.
            If isOra Then
                If adoInsert Then
                    If Not sipRs Is Nothing Then
                        If rowValues.Count > 0 Then
                            sipRs.ArrayInsert(lstTabNme, rowValues.ToArray)
                        End If
                    End If
                    rowValues.Clear()

                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Public Sub CloseDb()
        ' All closes share one Try, so if one close fails the later ones are skipped and the error
        ' is only reported.
        Try
            If isOra Then
                If Not sipRs Is Nothing Then
                    sipRs.Close()
                End If
                If Not sipDb Is Nothing Then
                    sipDb.Close()
                End If
                If Not oraFill Is Nothing Then
                    oraFill.CloseDb()
                End If

            Else
                If Not sipRs Is Nothing Then
                    sipRs.Close()
                End If
                If Not sipDb Is Nothing Then
                    sipDb.Close()
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Public Sub BeginTrans()
        On Error GoTo ErrorExit
        If isOra Then
            ' On Oracle, a transaction is opened only for the buffered path. CommitTrans and
            ' RollbackTrans test only the adoInsert flag.
            If adoInsert OrElse DoWithAdo(lstTabNme) Then
                sipDb.BeginTransaction()
            End If
        Else
            sipDb.BeginTransaction()
        End If
        Exit Sub
ErrorExit:
    End Sub
    Public Sub RollbackTrans()
        Try
            If isOra Then
                If adoInsert Then
                    sipDb.RollbackTransaction()
                End If
            Else
                sipDb.RollbackTransaction()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Public Sub CommitTrans()
        Try
            If isOra Then
                If adoInsert Then
                    sipDb.CommitTransaction()
                End If
            Else
                ErrorId = 8
                sipDb.CommitTransaction()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Private Function DoWithAdo(ByVal tabNme As String)
        Dim columns As DataColumnCollection = Nothing
        If Not sipRs Is Nothing Then columns = sipRs.Columns
        On Error GoTo ErrorExit
        Dim sqlTxt As String
        'Kein ADO speziele Abfragen
        Return True
        Exit Function
ErrorExit:
    End Function
    ''' <summary>
    ''' Converts val to the type of column atNme in sipRs and reports through outDoSetValue whether
    ''' to store it. A missing sipRs, a Nothing val or any conversion error gives DBNull, which
    ''' SetValue drops.
    ''' </summary>
    Private Function FormatValue(ByVal atNme As String, ByVal val As Object, ByRef outDoSetValue As Boolean)
        Dim columns As DataColumnCollection = Nothing
        Dim stTxt As String
        Dim result As Object = Nothing
        Try
            ErrorId = 13
            columns = sipRs.Columns
            outDoSetValue = True
            ErrorId = 9
            If columns.Contains(atNme) Then
                If columns(atNme).DataType Is GetType(String) Then
                    If val.ToString.Trim.Length > 0 Then
                        result = IxsaLix.Data.XML.EntityConverter.Convert(CStr(val))
                        If lstTabNme.ToLower.Trim.Equals("title") Then
                            If atNme.ToLower.Equals("tt") Then
                                ' In table title, column tt is cut after entity conversion: a
                                ' 300-character value keeps its first 254 characters.
                                If result.ToString.Length > 254 Then
                                    result = result.ToString.Substring(0, 254)
                                End If
                            End If
                        End If
                    Else
                        outDoSetValue = False
                        result = ""
                    End If
                ElseIf columns(atNme).DataType Is GetType(DateTime) Or columns(atNme).DataType Is GetType(Date) Then
                    stTxt = val.ToString.Trim
                    ' Non-empty text must suit StrToDateTime (yyyyMMdd with optional HHmmss).
                    ' Empty text gets the fixed default below instead of being skipped.
                    If Len(stTxt) > 0 Then
                        result = StrToDateTime(stTxt)
                    Else
                        Dim defaultDate As New DateTime(1899, 1, 1)
                        result = defaultDate
                    End If
                ElseIf IsNumeric(val) Then
                    ' Every other column type receives a whole number. For example, 12.7 becomes
                    ' 13, and 12.5 becomes 12 because Convert.ToInt32 rounds to even. 3000000000
                    ' exceeds Integer.MaxValue and becomes 0. A value below Integer.MinValue makes
                    ' Convert.ToInt32 throw, so the Catch returns DBNull.
                    result = Convert.ToDouble(val)
                    If result > Integer.MaxValue Then
                        result = 0
                    Else
                        result = Convert.ToInt32(result)
                    End If
                Else
                    ' A non-numeric value for a column that is neither text nor date is stored as
                    ' 0.
                    result = 0
                End If
            Else
                'worshipRel contains pf (page flag), which is not needed
                ErrorId = 12
                result = DBNull.Value
            End If
            ErrorId = 10
            Return result
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function
    Private Sub AddOraParams(ByVal tabNme As String)
        On Error GoTo ErrorExit
        sipRs = sipDb.GetRecordSet(tabNme)
        Exit Sub
ErrorExit:
    End Sub
    Private Function GetNumAttrib(ByVal val As Object) As Long
        On Error GoTo ErrorExit
        If IsNumeric(val) Then
            ' The return converts with VB rules, so "12.6" becomes 13. A value outside the Long
            ' range jumps to ErrorExit and gives 0.
            Return val
        Else
            Return 0
        End If
        Exit Function
ErrorExit:
        Return 0
    End Function
    Private Function GetDblAttrib(ByVal val As Object) As Double
        On Error GoTo ErrorExit
        If IsNumeric(val) Then
            Return val
        Else
            Return 0
        End If
        Exit Function
ErrorExit:
        Return 0
    End Function
    Private Function GetBoolAttrib(ByVal val As Object) As Boolean
        On Error GoTo ErrorExit
        ' A value that cannot convert, such as "abc", yields False. Numeric strings follow VB
        ' conversion, so "0" gives False and "1" gives True.
        Return val
        Exit Function
ErrorExit:
        Return False
    End Function
    Public Function GetDbPw() As String
        Dim pw As String

        ' Assembles a fixed value letter by letter. The result is the same text that SetDbPw in
        ' QuickXmlGlob stores in pwDbPw.
        Dim actPw As String = "P"
        pw = actPw
        actPw = "L"
        pw = pw & actPw
        actPw = "A"
        pw = pw & actPw
        actPw = "C"
        pw = pw & actPw
        actPw = "E"
        pw = pw & actPw
        actPw = "H"
        pw = pw & actPw
        actPw = "O"
        pw = pw & actPw
        actPw = "L"
        pw = pw & actPw
        actPw = "D"
        pw = pw & actPw
        actPw = "E"
        pw = pw & actPw
        actPw = "R"
        pw = pw & actPw
        actPw = "P"
        pw = pw & actPw
        actPw = "W"
        pw = pw & actPw
        Return pw
    End Function
End Class
