' Searches text for a set of expressions through an external COM text searcher and turns its XML
' answer into Match objects. Search normalizes the text and the expressions with DoReplace, and
' CreateExpXml sends the expressions as an XML terms list. ParseXml then maps each result term
' back to its ISearchExpr. Failures are reported and skipped rather than thrown, so callers may
' get an empty array.
Imports System.Text
Imports System.Xml
Imports IxsaLix.Diagnostics

Public Class SipQParserSearch

    Private Shared mSipQueryParser As SipQueryParser = Nothing
    Private Shared ReadOnly Property SipQueryParser As SipQueryParser
        Get
            If mSipQueryParser Is Nothing Then mSipQueryParser = New SipQueryParser
            Return mSipQueryParser
        End Get
    End Property

    Public Shared Function Search(ByVal inText As String, ByVal inExp() As ISearchExpr) As Match()
        Dim lSeaXml As String = CreateExpXml(inExp)
        ' The text goes through the same DoReplace as the expressions, so separators in both are
        ' spaces before matching.
        Dim lFindXml As String = SipQueryParser.Search(DoReplace(inText), lSeaXml)
        Return ParseXml(lFindXml, inExp)
    End Function
    Private Shared Function ParseXml(ByVal xml As String, ByVal inExp() As ISearchExpr) As Match()
        Dim lNdeTerm As XmlNode = Nothing
        Dim lNdeExtract As XmlNode = Nothing
        Dim lRet As New List(Of Match)

        Try
            Dim lDoc As New XmlDocument
            ' Unloadable XML, including an empty string from the parser, is reported and yields an
            ' empty array.
            lDoc.LoadXml(xml)
            lNdeTerm = lDoc.SelectSingleNode("/result/term")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return lRet.ToArray
        End Try

        ' Walks the first term and each following sibling. An error in one term is reported and
        ' the loop moves on to the next.
        While lNdeTerm IsNot Nothing
            Try
                Dim lStr As String = GetVal(lNdeTerm, "data")
                ' A term whose data attribute matches no expression adds nothing. Otherwise each
                ' child node of the term yields one Match.
                Dim lExp As ISearchExpr = GetSearchExpression(inExp, lStr)
                If lExp IsNot Nothing Then
                    lNdeExtract = lNdeTerm.FirstChild
                    While lNdeExtract IsNot Nothing
                        Dim ws, wl As Integer
                        ws = 0 : wl = 0
                        ' Whole-word expressions take their two numbers from ws and wl, and others
                        ' take them from hs and hl. A missing or non-numeric attribute becomes 0.
                        If lExp.MarkWholeWord Then
                            ws = GetValNum(lNdeExtract, "ws")
                            wl = GetValNum(lNdeExtract, "wl")
                        Else
                            ws = GetValNum(lNdeExtract, "hs")
                            wl = GetValNum(lNdeExtract, "hl")
                        End If
                        lRet.Add(New Match(lExp, "", ws, wl))
                        lNdeExtract = lNdeExtract.NextSibling
                    End While
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
            lNdeTerm = lNdeTerm.NextSibling
        End While

        Return lRet.ToArray
    End Function
    Private Shared Function GetSearchExpression(ByVal inExp() As ISearchExpr, ByVal exp As String) As ISearchExpr
        For Each lExp As ISearchExpr In inExp
            Dim lStr As String = lExp.Expression.Trim
            ' The comparison is exact and case-sensitive after DoReplace and trimming, mirroring
            ' what CreateExpXml sent. For example, the expression '(abc)' becomes ' abc ' and
            ' equals a data value of 'abc'. The first matching expression wins.
            If DoReplace(lStr).Trim.Equals(exp.Trim) Then
                Return lExp
            End If
        Next
        Return Nothing
    End Function
    Private Shared Function GetValNum(ByVal nde As XmlNode, ByVal atName As String) As Integer
        Try
            Dim n As String = GetVal(nde, atName)
            ' IsNumeric also accepts strings like '1.5', which Convert.ToInt32 rejects. That
            ' exception is caught below and gives 0.
            If IsNumeric(n) Then Return Convert.ToInt32(n) Else Return 0
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return 0
        End Try
    End Function
    Private Shared Function GetVal(ByVal nde As XmlNode, ByVal atName As String) As String
        Try
            If nde.Attributes(atName) Is Nothing Then Return ""
            Return nde.Attributes(atName).Value
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function
    Private Shared Function CreateExpXml(ByVal inExp() As ISearchExpr) As String
        Dim lB As New StringBuilder
        lB.Append("<RN><terms>")
        For Each lExp As ISearchExpr In inExp
            ' Ampersands and apostrophes are escaped for the single-quoted attribute. Angle
            ' brackets need no escaping because DoReplace has already turned them into spaces.
            lB.Append("<V typ='wc' data='" & DoReplace(lExp.Expression).Replace("&", "&amp;").Replace("'", "&apos;") & "' />")
        Next
        lB.Append("</terms></RN>")
        Return lB.ToString
    End Function

    Public Shared Function DoReplace(ByVal txt As String) As String
        Dim aryC() As Char = GetSepChar()
        Dim c As Char
        ' Each separator becomes exactly one space, so the result keeps the input's length and
        ' every other character stays at its original index.
        For Each c In aryC
            If CStr(c) = "(" Or CStr(c) = ")" Then
                txt = txt.Replace(CStr(c), " ")
            Else
                txt = txt.Replace(CStr(c), " ")
            End If
        Next
        Return txt
    End Function
    Private Shared Function GetSepChar() As Char()
        Dim aryC(16) As Char
        aryC(0) = ","c
        aryC(1) = "."c
        aryC(2) = ";"c
        aryC(3) = "("c
        aryC(4) = ")"c
        aryC(5) = "-"c
        aryC(6) = "_"c
        aryC(7) = "]"c
        aryC(8) = "["c
        aryC(9) = "{"c
        aryC(10) = "}"c
        aryC(11) = ":"c
        aryC(12) = "!"c
        aryC(13) = "\"c
        aryC(14) = " "c
        aryC(15) = "<"c
        aryC(16) = ">"c
        Return aryC
    End Function

End Class
