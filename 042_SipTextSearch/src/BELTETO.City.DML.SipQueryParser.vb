' Wraps a late-bound COM TextSearcher that loads a text, runs an XML search against it and returns
' the result XML. After one creation failure, no instance tries again.
Imports IxsaLix.Diagnostics

Public Class SipQueryParser
    Private mComObj As Object = Nothing
    Private Shared isSipQueryParserDisabled As Boolean

    Public Sub New()
        TryCreateObject(mComObj)
    End Sub
    Public Function Search(ByVal inText As String, ByVal inSrchXml As String) As String
        'Note: inText should be a valid xml using ampersand and not & or &amp;
        Dim outXmlResult As String = ""
        Dim outMatchCount As Integer = 0
        ' This placeholder text returns an empty string, which ParseXml reports as unloadable and
        ' turns into no matches.
        If inText = "Loading . . ." Then Return ""
        Try
            ' If the COM object was never created, this late-bound call throws, is reported, and
            ' the empty result is returned.
            mComObj.InitText(inText)
            mComObj.Search(inSrchXml, outXmlResult, outMatchCount)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

        Return outXmlResult
    End Function

    Public Shared Function TryCreateObject(ByRef outObj As Object) As Boolean
        If isSipQueryParserDisabled Then Return False
        Try
            outObj = CreateObject("SipQueryParser.TextSearcher")
            Return outObj IsNot Nothing
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            isSipQueryParserDisabled = True
            Return False
        End Try
    End Function

End Class
