''' <summary>
''' Shares state across the QuickXml classes: an entity converter, the table prefix pfx and the
''' isOra flag set by the Itf load methods, and pwDbPw filled by SetDbPw from Itf.Init.
''' StrToDateTime converts the compact date text that DbAccess.FormatValue receives for date
''' columns.
''' </summary>
Module QuickXmlGlob
    Public xmlEtyPrs As New IxsaLix.Data.XML.EntityConverter
    Public pfx As String
    Public isOra As Boolean
    Public pwDbPw As String
    ''' <summary>
    ''' Expects yyyyMMdd, optionally followed by HHmmss. A part that cannot be converted raises a
    ''' FormatException.
    ''' </summary>
    Public Function StrToDateTime(ByVal strDteTme As String) As DateTime
        Dim yr As Integer = 0
        Dim mo As Integer = 0
        Dim dy As Integer = 0
        Dim hr As Integer = 0
        Dim min As Integer = 0
        Dim sec As Integer = 0
        Try
            ' Mid returns an empty string past the end, so an 8-digit value gives midnight, but a
            ' 12-character yyyyMMddHHmm value fails at the seconds part. Out-of-range parts such
            ' as month 13 pass this step but make New DateTime throw ArgumentOutOfRangeException
            ' rather than FormatException.
            yr = Mid(strDteTme, 1, 4)
            mo = Mid(strDteTme, 5, 2)
            dy = Mid(strDteTme, 7, 2)
            If strDteTme.Length > 8 Then
                hr = Mid(strDteTme, 9, 2)
                min = Mid(strDteTme, 11, 2)
                sec = Mid(strDteTme, 13, 2)
            End If
        Catch ex As Exception
            'Geht nicht
            Throw New FormatException("Invalid date/time string: " & strDteTme, ex)
        End Try
        Return New DateTime(yr, mo, dy, hr, min, sec)
    End Function
    ''' <summary>
    ''' Initializes the global Variable pwDbPw
    ''' </summary>
    Public Sub SetDbPw()
        Dim actPw As String = "P"
        pwDbPw = actPw
        actPw = "L"
        pwDbPw = pwDbPw & actPw
        actPw = "A"
        pwDbPw = pwDbPw & actPw
        actPw = "C"
        pwDbPw = pwDbPw & actPw
        actPw = "E"
        pwDbPw = pwDbPw & actPw
        actPw = "H"
        pwDbPw = pwDbPw & actPw
        actPw = "O"
        pwDbPw = pwDbPw & actPw
        actPw = "L"
        pwDbPw = pwDbPw & actPw
        actPw = "D"
        pwDbPw = pwDbPw & actPw
        actPw = "E"
        pwDbPw = pwDbPw & actPw
        actPw = "R"
        pwDbPw = pwDbPw & actPw
        actPw = "P"
        pwDbPw = pwDbPw & actPw
        actPw = "W"
        pwDbPw = pwDbPw & actPw
    End Sub
End Module
