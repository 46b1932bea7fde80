Namespace Common
    ''' <summary>
    ''' The condition XML of one search field. The condition makers write into xmlSrch below the
    ''' entry made by CreateXmlEty; CreateSrchXml turns a typed search text into values, operators
    ''' and brackets there.
    ''' </summary>
    Public Class Parse
        Public Enum SearchType
            srchBool = 1
            srchEasy = 2
        End Enum

        Public xmlSrch As New xmlSearch

        Public Sub CreateXmlEty(ByVal etyName As String)
            xmlSrch.CreateRootEntry(etyName)
        End Sub

        Public Function GetSource() As String
            Return xmlSrch.GetSource()
        End Function

        ''' <summary>
        ''' Boolean search: "and", "or" and "not" become operators, "(" and ")" brackets, text in
        ''' double quotes stays one term, and words side by side form one value (a phrase). Easy
        ''' search takes the whole text as one value. With withCol each value stands in its own
        ''' column colName; without, the values go straight into the open element.
        ''' </summary>
        Public Sub CreateSrchXml(ByVal srchTxt As String, ByVal colName As String, ByVal srchTyp As SearchType, ByVal cmp As xmlSearch.compareType, ByVal withCol As Boolean)
            Dim colOpen As Boolean = False
            Dim brkCnt As Integer = 0

            If srchTyp = SearchType.srchEasy Then
                AddTerm(srchTxt.Trim, colName, cmp, withCol, colOpen)
            Else
                For Each tok As String In SplitSearch(srchTxt)
                    Select Case tok.ToLower
                        Case "and", "or", "not"
                            CloseTerm(colOpen)
                            xmlSrch.AddOp(tok.ToLower, 0)
                        Case "("
                            CloseTerm(colOpen)
                            xmlSrch.AddBrk(0)
                            brkCnt += 1
                        Case ")"
                            CloseTerm(colOpen)
                            ' A closing bracket without an opening one is dropped.
                            If brkCnt > 0 Then
                                xmlSrch.CloseBrk()
                                brkCnt -= 1
                            End If
                        Case Else
                            AddTerm(tok.Replace("""", ""), colName, cmp, withCol, colOpen)
                    End Select
                Next
            End If

            CloseTerm(colOpen)
            ' Brackets left open are closed at the end of the text.
            Do While brkCnt > 0
                xmlSrch.CloseBrk()
                brkCnt -= 1
            Loop
        End Sub

        Private Sub AddTerm(ByVal term As String, ByVal colName As String, ByVal cmp As xmlSearch.compareType, ByVal withCol As Boolean, ByRef colOpen As Boolean)
            If term.Length = 0 Then Return
            If withCol And Not colOpen Then
                xmlSrch.AddCol(colName, 0, cmp)
                colOpen = True
            End If
            xmlSrch.AddVal(term, 0, cmp)
        End Sub

        Private Sub CloseTerm(ByRef colOpen As Boolean)
            If colOpen Then
                xmlSrch.CloseCol()
                colOpen = False
            End If
        End Sub

        ''' <summary>
        ''' Splits at white space and around brackets; a quoted part keeps its quotes and spaces, so
        ''' a quoted "and" is no operator.
        ''' </summary>
        Private Function SplitSearch(ByVal srchTxt As String) As List(Of String)
            Dim toks As New List(Of String)
            Dim tok As New Text.StringBuilder
            Dim inQuote As Boolean = False

            For Each c As Char In srchTxt
                If c = """"c Then
                    inQuote = Not inQuote
                    tok.Append(c)
                ElseIf inQuote Then
                    tok.Append(c)
                ElseIf Char.IsWhiteSpace(c) Or c = "("c Or c = ")"c Then
                    If tok.Length > 0 Then toks.Add(tok.ToString)
                    tok.Length = 0
                    If Not Char.IsWhiteSpace(c) Then toks.Add(c.ToString)
                Else
                    tok.Append(c)
                End If
            Next
            If tok.Length > 0 Then toks.Add(tok.ToString)

            Return toks
        End Function
    End Class
End Namespace
