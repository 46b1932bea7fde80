' Requests a word list from the server and splits a length-prefixed word-list string into an
' array. An instance keeps a user id, password and licence value; GetWordListFromSvr first builds
' the XML info, select and par tables through AddInfoValues, then appends a WordListParams table
' with the lowercased search word and limit, and runs the SBOGetWordList server process. The
' server reply comes back unchanged as a string, or as "" when the call fails. The shared
' GetWordlist overloads work on any string of the form "count###" followed by words, each preceded
' by its length, and need no instance state.
Imports IxsaLix.Data
Public Class WordList

    ''' <summary>
    ''' Set once by the constructor and written into the info table of every request that
    ''' AddInfoValues builds.
    ''' </summary>
    Protected m_userid As Integer
    Protected m_pw As String
    Protected m_lic As Integer

#Region "Ctor"
    Public Sub New(ByVal userid As Integer, ByVal passwd As String, ByVal licInfo As Integer)
        m_userid = userid
        m_pw = passwd
        m_lic = licInfo
    End Sub
#End Region

#Region "GetWordList"
    Public Function GetWordListFromSvr(ByVal sSrchWord As String, _
                                       Optional ByVal lLimit As Long = 100000) As String
        Dim sOut As String = ""
        Dim sInXml As String = ""
        Dim xml As New XML.Manager()

        ' Info values go in first, so WordListParams is appended to the same XML document after
        ' them.
        sInXml = AddInfoValues(sInXml)

        xml.Source = sInXml

        ' If the XML is invalid or the table cannot be added, the request is sent with only the
        ' info, select and par tables.
        If xml.IsValid Then
            If xml.AddTable("WordListParams") Then
                xml.AddField("srchWord")
                xml.AddField("limit")
                xml.AddNew()
                xml.Value("srchWord") = sSrchWord.ToLower
                xml.Value("limit") = lLimit.ToString
                sInXml = xml.Source
            End If
        End If

        If Not (SimpleInterface.ExecuteProcess(ServerObject.Type.SBOGetWordList, sInXml, sOut)) Then
            sOut = ""
        End If

        Return sOut
    End Function

    ''' <summary>
    ''' The select table gets one row per requested column name, and the par table gets a single cnt
    ''' row with no value set.
    ''' </summary>
    Private Function AddInfoValues(ByVal inStr As String, Optional ByVal isSubSearch As Boolean = False) As String
        Dim xml As XML.Manager = New XML.Manager()

        xml.Source = inStr

        ' Input that does not parse is dropped, and the tables are built on a new empty manager.
        If Not (xml.IsValid) Then
            xml = New XML.Manager()
        End If

        xml.AddTable("info")
        xml.AddField("nsts")
        xml.AddField("usrid")
        xml.AddField("pw")
        xml.AddField("lic")
        xml.AddField("content")
        xml.AddField("extrst")
        xml.AddField("image")
        xml.AddField("abst")
        xml.AddField("staticresult")
        xml.AddField("language")
        xml.AddField("isSubSearch")
        xml.AddNew()
        xml.ValNum("usrid") = m_userId
        xml.ValStr("pw") = m_pw
        xml.ValNum("lic") = m_lic
        xml.ValBool("nsts") = False
        xml.ValBool("extrst") = True
        xml.ValBool("content") = True
        xml.ValBool("image") = False
        xml.ValBool("abst") = False
        xml.ValBool("staticresult") = True
        xml.ValBool("issubsearch") = isSubSearch

        xml.AddTable("select")
        xml.AddField("val")
        xml.AddNew()
        xml.Value("val") = "famid"
        xml.AddNew()
        xml.Value("val") = "memid"
        xml.AddNew()
        xml.Value("val") = "cc"
        xml.AddNew()
        xml.Value("val") = "docno"
        xml.AddNew()
        xml.Value("val") = "mufiled"
        xml.AddNew()
        xml.Value("val") = "muvsn"
        xml.AddNew()
        xml.Value("val") = "mutitle"
        xml.AddNew()
        xml.Value("val") = "muass"
        xml.AddNew()
        xml.Value("val") = "muinv"

        xml.AddTable("par")
        xml.AddField("cnt")
        xml.AddNew()


        Return xml.Source
    End Function

#End Region

#Region "static functions"

#Region "GetWordList"
    ''' <summary>
    ''' Same parsing as the two-argument overload, with the word count thrown away.
    ''' </summary>
    Public Shared Function GetWordlist(ByRef inStrWordList As String) As String()
        Dim x As Long
        Return GetWordlist(inStrWordList, x)
    End Function
    ''' <summary>
    ''' For "2###3abc2de", the count is 2 and the offset starts at 4; the digit 3 moves the offset
    ''' to 8, "abc" fills word 0, the digit 2 moves it to 11, and "de" fills word 1, giving
    ''' {"abc","de"}.
    ''' </summary>
    Public Shared Function GetWordlist(ByRef inStrWordList As String, ByRef outCount As Long) As String()
        Dim wordList() As String = Nothing
        If inStrWordList.Trim.Length = 0 Then
            outCount = 0
            Return Nothing
        End If

        Dim hshStartPos As Long = inStrWordList.IndexOf("###")
        ' Less than 1 rejects both a missing marker (-1) and a marker with no count in front of it
        ' (0).
        If hshStartPos < 1 Then
            outCount = 0
            Return Nothing
        End If

        Dim sWordCnt As String = inStrWordList.Substring(0, hshStartPos)
        Dim lWordCnt As Long
        If IsNumeric(sWordCnt) Then
            lWordCnt = sWordCnt
        Else
            outCount = 0
            Return Nothing
        End If
        Dim cChars As Char() = inStrWordList.ToCharArray
        Dim lOffSet As Long = hshStartPos + 3
        Dim lWordIdx As Long = -1
        Dim sZiffern As String

        ' The count must be positive and no larger than the number of characters after the marker.
        If lWordCnt <= 0 OrElse lWordCnt > cChars.Length - lOffSet Then
            outCount = 0
            Return Nothing
        End If

        ReDim wordList(lWordCnt - 1)

        ' Positions equal to lOffSet hold a length; lWordIdx indexes the word being filled, starting
        ' at -1.
        For i As Integer = hshStartPos + 3 To cChars.Length - 1

            ' Reaching the offset means a length prefix starts here; the offset then jumps past
            ' the prefix and the word's characters.
            If lOffSet = i Then
                If i + 1 <= cChars.Length - 1 Then
                    sZiffern = cChars(i + 1).ToString
                Else
                    sZiffern = ""
                End If
                ' A digit right after the first length digit makes a two-digit length, and i is
                ' advanced past it.
                If IsNumeric(sZiffern) Then
                    sZiffern = cChars(i).ToString() & cChars(i + 1).ToString
                    i = i + 1
                Else
                    sZiffern = cChars(i).ToString
                End If

                If IsNumeric(sZiffern) Then
                    Dim wordLength As Long = sZiffern
                    lOffSet = lOffSet + sZiffern.Length + wordLength
                    lWordIdx = lWordIdx + 1
                Else
                    'Technisch funktionell, es könnte auch 'Return Nothing' sein !!
                    wordList = Nothing
                    Exit For
                End If

            Else
                ' A string with more words than its count yields Nothing.
                If lWordIdx > lWordCnt - 1 Then
                    'Technisch funktionell, es könnte auch 'Return Nothing' sein !!
                    wordList = Nothing
                    Exit For
                End If
                ' A declared length that runs past the end of the string yields Nothing.
                If lOffSet > cChars.Length Then
                    wordList = Nothing
                    Exit For
                End If
                wordList(lWordIdx) &= cChars(i).ToString
            End If
        Next i


        ' outCount reports the declared count even when trailing entries were never filled.
        If Not wordList Is Nothing Then
            outCount = lWordCnt
        Else
            outCount = 0
        End If
        Return wordList
    End Function
#End Region
#End Region

End Class
