' Requests a word list from the server and splits a length-prefixed string into words. The
' constructor stores a user id, password and number, and AddInfoValues writes these into the info
' table of every request. GetWordListFromSvr builds an XML document through Manager: first the
' info, select and par tables, then a WordListParams table holding the search word and limit. It
' sends this with SimpleInterface.ExecuteProcess. The Shared GetWordlist overloads need no
' instance; they parse a count, the marker ###, and then words that each start with a one- or
' two-digit length.
Imports IxsaLix.Data.XML
Public Class WordList
    ''' <summary>
    ''' These are set only by the constructor and are copied into the info table of each request
    ''' built by AddInfoValues.
    ''' </summary>
    Protected m_userid As Integer
    Protected m_pw As String
    Protected m_lic As Integer

    Public Sub New(ByVal userid As Integer, ByVal passwd As String, ByVal licInfo As Integer)
        m_userid = userid
        m_pw = passwd
        m_lic = licInfo
    End Sub

    'Wortliste vom Server holen
    Public Function GetWordListFromSvr(ByVal sSrchWord As String, Optional ByVal lLimit As Long = 100000) As String
        ' Returns the server's raw answer, or an empty string when ExecuteProcess reports failure;
        ' lLimit defaults to 100000 and is sent as text.
        Dim inXML As String
        Dim m_XML As New SimpleInterface
        Dim objXML As Manager
        Dim strResult As String
        strResult = ""
        inXML = ""
        objXML = New Manager
        ' Starting from an empty source, AddInfoValues returns a document with the info, select
        ' and par tables, and WordListParams is added after them.
        inXML = AddInfoValues(inXML, False)
        objXML.Source = inXML
        ' If the document is not valid or the table cannot be added, the request is still sent,
        ' but without the search word and limit.
        If objXML.IsValid Then
            If objXML.AddTable("WordListParams") Then
                objXML.AddField("srchWord")
                objXML.AddField("limit")
                ' Werte hinzufügen
                objXML.AddNew()
                ' The search word is lower-cased before sending, so the server sees "Pat" and
                ' "pat" alike.
                objXML.Value("srchWord") = sSrchWord.ToLower
                objXML.Value("limit") = lLimit.ToString
                inXML = objXML.Source
            End If
        End If
        inXML = objXML.Source
        ' ExecuteProcess fills strResult; on a False return it is reset, so callers get an empty
        ' string on failure.
        If Not m_XML.ExecuteProcess(ServerObject.Type.SBOGetWordList, inXML, strResult) Then
            strResult = ""
        End If
        Return strResult
    End Function
    ''' <summary>
    ''' Builds three tables and returns the document as text: an info table with the credentials and
    ''' fixed Boolean flags, a select table naming nine columns one per row, and a par table with
    ''' one empty cnt row. An invalid input source is replaced by a fresh Manager.
    ''' </summary>
    Private Function AddInfoValues(ByVal inStr As String, Optional ByVal isSubSearch As Boolean = False) As String
        Dim objXML As New Manager

        objXML.Source = inStr
        If Not objXML.IsValid Then
            objXML = New Manager
        End If
        objXML.AddTable("info")
        objXML.AddField("nsts")
        objXML.AddField("usrid")
        objXML.AddField("pw")
        objXML.AddField("lic")
        objXML.AddField("content")
        objXML.AddField("extrst")
        objXML.AddField("image")
        objXML.AddField("abst")
        objXML.AddField("rtf")
        objXML.AddField("staticresult")
        objXML.AddField("language")
        objXML.AddField("isSubSearch")

        ' A single row holds the info values; ValNum, ValStr and ValBool write typed values into
        ' it.
        objXML.AddNew()
        objXML.ValNum("usrid") = m_userid
        objXML.ValStr("pw") = m_pw
        objXML.ValNum("lic") = m_lic
        objXML.ValBool("nsts") = False
        objXML.ValBool("extrst") = True
        objXML.ValBool("content") = True
        objXML.ValBool("image") = False
        objXML.ValBool("abst") = False
        objXML.ValBool("rtf") = False
        objXML.ValBool("staticresult") = True
        objXML.ValBool("issubsearch") = isSubSearch

        ' Each AddNew starts a row, so the select table ends up with nine rows, one column name
        ' each.
        objXML.AddTable("select")
        objXML.AddField("val")
        objXML.AddNew() : objXML.Value("val") = "famid"
        objXML.AddNew() : objXML.Value("val") = "memid"
        objXML.AddNew() : objXML.Value("val") = "cc"
        objXML.AddNew() : objXML.Value("val") = "docno"
        objXML.AddNew() : objXML.Value("val") = "mufiled"
        objXML.AddNew() : objXML.Value("val") = "muvsn"
        objXML.AddNew() : objXML.Value("val") = "mutitle"
        objXML.AddNew() : objXML.Value("val") = "muass"
        objXML.AddNew() : objXML.Value("val") = "muinv"

        objXML.AddTable("par")
        objXML.AddField("cnt")
        objXML.AddNew()
        Return objXML.Source
    End Function

    ''' <summary>
    ''' An overload that discards the word count.
    ''' </summary>
    Public Shared Function GetWordlist(ByRef inStrWordList As String) As String()
        Return GetWordlist(inStrWordList, 0)
    End Function

    ''' <summary>
    ''' Parses text shaped as the count, then ###, then a length prefix before each word. For
    ''' example, 2###3cat5horse gives {"cat","horse"} with outCount 2. It returns Nothing, with
    ''' outCount 0, on blank text, on no ### after at least one character, on a non-numeric or zero
    ''' count, or on a bad prefix.
    ''' </summary>
    Public Shared Function GetWordlist(ByRef inStrWordList As String, ByRef outCount As Long) As String()
        Dim charWordList() As Char
        Dim lWordIdx As Long
        Dim lOffSet As Long
        Dim returnValue As String() = Nothing
        Dim tempStr As String
        tempStr = inStrWordList
        Dim sWordCnt As String
        Dim countStr As String
        Dim wpos As Long
        Dim count As Long
        If tempStr.Trim.Length > 0 Then

            wpos = tempStr.IndexOf("###")
            ' wpos >= 1 needs at least one count character before ###, so a leading ### (0) or a
            ' missing marker (-1) is rejected.
            If wpos >= 1 Then
                sWordCnt = tempStr.Substring(0, wpos)
                If IsNumeric(sWordCnt) Then
                    count = CLng(sWordCnt)
                    charWordList = tempStr.ToCharArray()
                    ' lOffSet is the index of the next length prefix; lWordIdx starts at -1 so
                    ' the first prefix selects slot 0.
                    lOffSet = wpos + 3
                    lWordIdx = -1

                    If count = 0 Then
                        returnValue = Nothing
                    Else
                        ' This makes count slots; if the text holds fewer words, the unused slots
                        ' stay Nothing while outCount still reports count.
                        ReDim returnValue(count - 1)
                        For i As Integer = wpos + 3 To charWordList.Length - 1
                            If lOffSet = i Then
                                ' A digit right after the prefix start makes it a two-digit
                                ' length, so lengths up to 99 can be read; advancing i skips that
                                ' digit so it is not added to the word.
                                If i + 1 <= charWordList.Length - 1 Then
                                    countStr = charWordList(i + 1).ToString
                                Else
                                    countStr = ""
                                End If
                                If IsNumeric(countStr) Then
                                    countStr = charWordList(i).ToString + charWordList(i + 1).ToString
                                    i = i + 1
                                Else
                                    countStr = charWordList(i).ToString
                                End If
                                If IsNumeric(countStr) Then
                                    ' Trace for 3cat starting at index 4: lOffSet becomes 4 + 1 +
                                    ' 3 = 8, the index of the next prefix, and the word slot moves
                                    ' from -1 to 0.
                                    lOffSet = lOffSet + (countStr.Length + CLng(countStr))
                                    lWordIdx = lWordIdx + 1
                                Else
                                    returnValue = Nothing
                                    Exit For
                                End If
                            Else
                                ' More words than the announced count make the whole result
                                ' Nothing.
                                If lWordIdx > count - 1 Then
                                    returnValue = Nothing
                                    Exit For
                                Else
                                    ' A declared length that runs past the end also gives Nothing:
                                    ' in 1###5ab, lOffSet reaches 10 against a length of 7.
                                    If lOffSet > charWordList.Length Then
                                        returnValue = Nothing
                                        Exit For
                                    Else
                                        ' Characters are added one at a time; with the + operator
                                        ' on strings, a Nothing slot acts as an empty string.
                                        returnValue(lWordIdx) = returnValue(lWordIdx) + charWordList(i).ToString
                                    End If
                                End If
                            End If
                        Next
                    End If
                Else
                    returnValue = Nothing
                End If
            Else
                returnValue = Nothing
            End If
        Else
            returnValue = Nothing
        End If
        ' outCount takes count only when an array is returned; otherwise it is zero.
        If Not returnValue Is Nothing Then
            outCount = count
        Else
            outCount = 0
        End If

        Return returnValue
    End Function
End Class
