' Static text helpers: splitting on a multi-character separator, turning delimited id strings into
' integer arrays, measuring and wrapping text to a pixel width, and finding words around a
' position. The word routines all lead into the five-argument GetNextPos. It scans a char array
' for the first character whose separator status matches a flag, using the fixed punctuation and
' whitespace set from GetSeparatorArray unless a set is passed. WrapText measures candidate lines
' with GetTextSize and inserts the line breaks afterwards. The nested StringBuilder keeps a
' growable char buffer, and UniqueKey hands out random integers from a generator created on first
' use.
Option Strict On
Imports IxsaLix.Diagnostics
Namespace Tools
    Public Class Text
        Public Enum SearchDirection
            forward = 1
            backward = 2
        End Enum
        ''' <summary>
        ''' Checks every index for an exact match of the separator and cuts out the text since the
        ''' previous match; after a match the loop index jumps past the separator, so matches never
        ''' overlap. Leading or doubled separators give empty entries, but a trailing separator adds
        ''' no empty last entry: "," on "a,,b," matches at 1, 2 and 4 and returns {"a", "", "b"}.
        ''' Empty text returns an empty array.
        ''' </summary>
        Shared Function Split(ByVal inSeparator As String, ByRef inText As String) As String()
            Dim retArr(0) As String
            Dim retCnt As Integer
            Dim textBuffer As String

            Dim textAsChars() As Char = inText.ToCharArray

            Dim lenSep, idxStart, idxFound As Integer

            textBuffer = ""
            lenSep = inSeparator.Length
            idxStart = 0
            idxFound = 0
            retCnt = 0

            ReDim Preserve retArr(-1)
            For idx As Integer = 0 To textAsChars.Length - lenSep
                textBuffer = New String(textAsChars, idx, lenSep)
                If textBuffer.Equals(inSeparator) Then
                    idxFound = idx
                    ReDim Preserve retArr(retCnt)
                    retArr(retCnt) = New String(textAsChars, idxStart, idxFound - idxStart)
                    idxStart = idxFound + lenSep
                    retCnt = retCnt + 1
                    ' Adds lenSep - 1 so that, with the loop's own step, scanning resumes at the
                    ' first character after the separator.
                    idx = idx + (lenSep - 1)
                End If
            Next
            ' Only text left after the last separator becomes a final entry; with no separator at
            ' all this is the whole text.
            If idxStart < textAsChars.Length Then
                'generate last entry
                ReDim Preserve retArr(retCnt)
                retArr(retCnt) = New String(textAsChars, idxStart, textAsChars.Length - idxStart)
            End If

            Return retArr
        End Function
        Shared Function IdListToLongArray(ByVal inString As String, ByVal inSeparator As String) As Integer()
            Dim retStr() As String
            ' Empty or Nothing input yields an empty array rather than a single zero entry.
            If String.IsNullOrEmpty(inString) Then
                Return New Integer() {}
            Else
                ' Only the first character of inSeparator is used, because the string is converted
                ' to a single Char for String.Split.
                retStr = inString.Split(CType(inSeparator, Char))
                Return StringArrayToLongArray(retStr)
            End If
        End Function
        ''' <summary>
        ''' Keeps the length and order of the input; entries that are empty, Nothing or rejected by
        ''' IsNumeric become 0, and the rest are parsed as Int64 and narrowed to Integer.
        ''' </summary>
        Shared Function StringArrayToLongArray(ByVal valLstStr() As String) As Integer()
            Dim numRet() As Integer = {}
            Dim act As String
            If valLstStr.Length > 0 Then
                ReDim Preserve numRet(valLstStr.Length - 1)
                For idx As Integer = 0 To valLstStr.Length - 1
                    act = valLstStr(idx)
                    If String.IsNullOrEmpty(act) Then
                        numRet(idx) = 0
                    Else
                        If IsNumeric(act) Then
                            numRet(idx) = CType(System.Convert.ToInt64(act), Integer)
                        Else
                            numRet(idx) = 0
                        End If
                    End If
                Next
            End If
            Return numRet
        End Function
        Shared Function ArrayListToStringArray(ByVal inLst As System.Collections.ArrayList) As String()
            Dim retLst As New List(Of String)
            Dim tmpObj As Object
            For Each tmpObj In inLst
                retLst.Add(tmpObj.ToString)
            Next

            Return retLst.ToArray
        End Function

        ''' <summary>
        ''' Walks the text word by word: the first GetNextPos finds where the next word starts, the
        ''' second where it ends, and the line from startPos to that end is measured. When it is
        ''' wider than maxWidth, the end of the previous word becomes a break and the new line
        ''' starts there. For "aa bb cc", where "aa bb" fits but "aa bb cc" does not, a break is
        ''' recorded at 5, giving "aa bb", a newline, then " cc"; the separator stays at the head of
        ''' the next line.
        ''' </summary>
        Public Shared Function WrapText(ByVal inText As String, ByVal inFont As Font, ByVal maxWidth As Integer) As String
            Dim newLines As New ArrayList

            Dim nextPos As Integer
            Dim startPos As Integer = 0
            Dim stopPos As Integer = 0
            Dim lastStopPos As Integer = 0
            Dim cont As Boolean = True

            While cont
                nextPos = GetNextPos(inText, stopPos, False)
                If nextPos > -1 Then
                    stopPos = GetNextPos(inText, nextPos, True)
                    If stopPos = -1 Then
                        stopPos = inText.Length
                        cont = False
                    End If
                    If (GetTextSize(inText.Substring(startPos, stopPos - startPos), inFont).Width > maxWidth) Then
                        newLines.Add(lastStopPos)
                        startPos = lastStopPos
                    End If
                    lastStopPos = stopPos
                Else
                    cont = False
                End If
            End While

            ' Inserts from the last break back to the first, so the inserted newlines do not shift
            ' offsets that are still to be used.
            For idx As Integer = newLines.Count - 1 To 0 Step -1
                nextPos = CInt(newLines(idx))
                inText = inText.Insert(nextPos, Environment.NewLine)
            Next

            Return inText
        End Function
        ''' <summary>
        ''' Measures with the Graphics of a newly created Control, for callers that have no Graphics
        ''' at hand.
        ''' </summary>
        Public Shared Function GetTextSize(ByRef inText As String, ByVal inFont As Font) As Size
            Dim g As System.Drawing.Graphics
            Dim ctrl As New System.Windows.Forms.Control()

            g = ctrl.CreateGraphics
            Return GetTextSize(g, inText, inFont)
        End Function
        Public Shared Function GetTextSize(ByVal g As System.Drawing.Graphics, ByRef inText As String, ByVal inFont As Font) As Size
            Dim textSz As Size = New Size(0, 0)


            ' MeasureString returns Single values; CInt rounds them to the nearest whole pixel.
            With g.MeasureString(inText, inFont)
                textSz = New Size(CInt(.Width), CInt(.Height))
            End With

            Return textSz
        End Function
        ''' <summary>
        ''' Skips to the first separator at or after inPos and takes the word that follows it, up to
        ''' the next separator or the end of the text. For "one two three" and inPos 0, the
        ''' separator at 3 gives start 4 and the one at 7 gives "two". With no separator ahead, -1 +
        ''' 1 makes the start 0. Any exception is reported and yields an empty string.
        ''' </summary>
        Shared Function GetNextWord(ByVal inText As String, ByVal inPos As Integer) As String
            Try
                Dim startPos, stopPos As Integer

                startPos = GetNextPos(inText, inPos, True, SearchDirection.forward) + 1
                stopPos = GetNextPos(inText, startPos, True, SearchDirection.forward)

                If stopPos = -1 Then
                    stopPos = inText.Length
                End If

                Return inText.Substring(startPos, stopPos - startPos)

            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return ""
            End Try
        End Function
        ''' <summary>
        ''' Searches outward from inPos in both directions for separators and returns the text
        ''' between them. For "one two" and inPos 5, the backward scan finds 3 and the forward scan
        ''' finds none, so the result is "two". If inPos is itself a separator, both scans stop
        ''' there, the start passes the stop, Substring throws and the catch returns an empty
        ''' string.
        ''' </summary>
        Shared Function GetWordFromPosition(ByVal inText As String, ByVal inPos As Integer) As String
            Try
                Dim startPos, stopPos As Integer

                startPos = GetNextPos(inText, inPos, True, SearchDirection.backward)
                stopPos = GetNextPos(inText, inPos, True, SearchDirection.forward)

                startPos = startPos + 1
                If stopPos = -1 Then
                    stopPos = inText.Length
                End If

                Return inText.Substring(startPos, stopPos - startPos)

            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return ""
            End Try
        End Function
        ''' <summary>
        ''' Shorthand overloads: without a separator array they use GetSeparatorArray, and without a
        ''' direction they scan forward.
        ''' </summary>
        Shared Function GetNextPos(ByRef inText As String, ByVal startPos As Integer, ByVal searchSep As Boolean) As Integer
            Return GetNextPos(inText, GetSeparatorArray, startPos, searchSep)
        End Function
        Shared Function GetNextPos(ByRef inText As String, ByVal inSepArr() As Char, ByVal startPos As Integer, ByVal searchSep As Boolean) As Integer
            Return GetNextPos(inText, inSepArr, startPos, searchSep, SearchDirection.forward)
        End Function
        Shared Function GetNextPos(ByRef inText As String, ByVal startPos As Integer, ByVal searchSep As Boolean, ByVal d As SearchDirection) As Integer
            Return GetNextPos(inText, GetSeparatorArray, startPos, searchSep, d)
        End Function
        ''' <summary>
        ''' Scans from startPos forward to the end, or backward to index 0. It returns the first
        ''' index whose separator status equals searchSep, or -1 if there is none. A forward scan
        ''' starting at or past the end returns -1 without reading; a backward scan needs startPos
        ''' inside the text.
        ''' </summary>
        Shared Function GetNextPos(ByRef inText As String, ByVal inSepArr() As Char, ByVal startPos As Integer, ByVal searchSep As Boolean, ByVal d As SearchDirection) As Integer
            Dim textAsChr() As Char = inText.ToCharArray
            Dim stopPos, loopEnd, loopStep As Integer

            stopPos = -1
            loopEnd = 0
            loopStep = 0

            If d = SearchDirection.forward Then
                loopEnd = textAsChr.Length - 1
                loopStep = 1
            ElseIf d = SearchDirection.backward Then
                loopEnd = 0
                loopStep = -1
            End If

            For idx As Integer = startPos To loopEnd Step loopStep
                ' With searchSep True the scan stops on the first separator, with False on the
                ' first non-separator; WrapText and the word routines use this pair to find where
                ' words start and end.
                If searchSep = IsSep(textAsChr(idx), inSepArr) Then
                    stopPos = idx
                    Exit For
                End If
            Next
            Return stopPos
        End Function


        ''' <summary>
        ''' Linear membership test of one character against the separator set.
        ''' </summary>
        Private Shared Function IsSep(ByVal inC As Char, ByVal inCArr() As Char) As Boolean
            Dim retVal As Boolean = False
            For Each myc As Char In inCArr
                If myc.Equals(inC) Then
                    retVal = True
                    Exit For
                End If
            Next
            Return retVal
        End Function

        ''' <summary>
        ''' Builds a new ten-character set on each call: the punctuation : ; . , ! ? plus space,
        ''' tab, line feed and carriage return.
        ''' </summary>
        Private Shared Function GetSeparatorArray() As Char()
            Dim fncRet(9) As Char
            fncRet(0) = CType(":", Char)
            fncRet(1) = CType(";", Char)
            fncRet(2) = CType(".", Char)
            fncRet(3) = CType(",", Char)
            fncRet(4) = CType("!", Char)
            fncRet(5) = CType("?", Char)
            fncRet(6) = CType(" ", Char)
            fncRet(7) = CType(vbTab, Char)
            fncRet(8) = CType(vbLf, Char)
            fncRet(9) = CType(vbCr, Char)
            Return fncRet
        End Function

        ''' <summary>
        ''' Zählt wie oft ein zeichen oder string in einem text vorkommt
        ''' </summary>
        ''' <param name="inText">Der text</param>
        ''' <param name="stringToSearch">der gesuchte string</param>
        ''' <returns>Anzahl der treffer</returns>
        Shared Function GetOccurenceCount(ByRef inText As String, ByVal stringToSearch As String) As Integer
            Dim cnt As Integer = 0
            Try
                Dim i As Integer = -1
                ' Each search restarts one character after the last hit, so overlapping matches
                ' count: "aa" in "aaa" is found at 0 and 1, giving 2. IndexOf with a string
                ' argument compares using the current culture.
                Do
                    i = inText.IndexOf(stringToSearch, i + 1)
                    If i > -1 Then
                        cnt = cnt + 1
                    End If
                Loop While (i > -1)

            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                cnt = 0
            End Try
            Return cnt
        End Function

        ''' <summary>
        ''' Sorts a string array in place with Array.Sort and its default comparer.
        ''' </summary>
        Public Class Sorter
            Private idxStartSort As Integer = 0
            Private idxEndSort As Integer = 0

            Public Sub New()
            End Sub

            Public Shared Sub SortStringList(ByRef strList() As String)
                Dim mySort As New Sorter
                mySort.Sort(strList)
            End Sub

            Public Sub Sort(ByRef strList() As String)
                Array.Sort(strList)
            End Sub

        End Class
        ''' <summary>
        ''' Collects text in a char array that grows in bufferStep chunks; actBufferPos counts the
        ''' chars in use, never exceeds the array length, and ToString copies only that many.
        ''' </summary>
        Public Class StringBuilder
            Private stringBuffer() As Char = {}
            Private bufferStep As Long = 100000
            Private actBufferPos As Long = 0

            Public Sub New()
                Init(100000)
            End Sub
            Public Sub New(ByVal inBufferStep As Long)
                Init(inBufferStep)
            End Sub
            Private Sub Init(ByVal inBufferStep As Long)
                bufferStep = inBufferStep
                ' Empties the buffer before the first extension, so the starting capacity equals
                ' inBufferStep.
                ReDim Preserve stringBuffer(-1)
                ExtendBuffer(bufferStep)
            End Sub
            Public Overrides Function ToString() As String
                Return New String(stringBuffer, 0, CInt(actBufferPos))
            End Function
            Public Sub Append(ByRef inString As String)
                Append(inString.ToCharArray)
            End Sub
            Public Sub Append(ByRef inChar() As Char)
                ' Grows by one step if that is enough, otherwise by exactly the incoming length.
                ' With a 100000 buffer, 99990 used and 20 chars appended, one step gives 200000;
                ' appending 250000 chars to an empty default buffer fails the test and grows it to
                ' 350000.
                If actBufferPos + inChar.Length > stringBuffer.Length Then
                    If stringBuffer.Length + bufferStep >= actBufferPos + inChar.Length Then
                        ExtendBuffer(bufferStep)
                    Else
                        ExtendBuffer(inChar.Length)
                    End If
                End If
                AddCharacter(inChar)
            End Sub
            Private Sub AddCharacter(ByRef inChar() As Char)
                Array.Copy(inChar, 0, stringBuffer, actBufferPos, inChar.Length)
                actBufferPos = actBufferPos + inChar.Length
            End Sub
            Private Sub ExtendBuffer(ByVal extendSize As Long)
                ReDim Preserve stringBuffer(CInt(stringBuffer.Length + extendSize - 1))
            End Sub
        End Class
    End Class
    ''' <summary>
    ''' Produces random integers for use as keys; the generator is created the first time it is
    ''' needed.
    ''' </summary>
    Public Class UniqueKey
        Private meRandom As Random
        Private intVal As Integer
        Sub New()
            meRandom = Nothing
            intVal = 0
        End Sub
        Private ReadOnly Property Random() As Random
            Get
                If meRandom Is Nothing Then
                    ' Seeded with the current millisecond, so only 1000 distinct seeds, and so
                    ' only 1000 sequences, are possible.
                    meRandom = New Random(Now.Millisecond)
                End If
                Return meRandom
            End Get
        End Property
        Public Function GetNew() As Integer
            ' Random.Next excludes its upper bound, so results run from -1 to Integer.MaxValue -
            ' 1.
            Return Random.Next(-1, Integer.MaxValue)
        End Function
        ''' <summary>
        ''' Delegates to the UniqKey instance held by GlobMain.Glob, so shared callers draw from
        ''' that instance's generator.
        ''' </summary>
        Public Shared Function CreateKey() As Integer
            Return GlobMain.Glob.UniqKey.GetNew
        End Function
    End Class
End Namespace
