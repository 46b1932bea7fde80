''' <summary>
''' Rewrites a 7- or 8-character JP number that does not already start with S or H. The first one or
''' two digits become the era number. It is prefixed H below 12 and S otherwise, padded to two
''' digits, and followed by the remainder without leading zeros. For example, "2012345" becomes
''' "H0212345". Any other input returns unchanged.
''' </summary>
Public Class OPSNumConverter

    Public Shared Function Convert(cc As String, docNo As String, kd As String)

        Dim oldDocNo As String

        oldDocNo = docNo
        docNo = docNo.ToUpper.Trim

        ' Only bare JP numbers of 7 or 8 characters are rewritten; everything else
        ' returns the input unchanged.
        If cc.ToUpper = "JP" AndAlso Not (docNo.StartsWith("S") Or docNo.StartsWith("H")) AndAlso docNo.Length >= 7 AndAlso docNo.Length < 9 Then

            Dim ccNr As Integer = -1
            Dim jccNo As String = ""
            Dim pubNo As String = ""

            If docNo.Length = 7 Then
                ccNr = CInt(docNo.Substring(0, 1))
                pubNo = docNo.Substring(1)
            End If

            If docNo.Length = 8 Then
                ccNr = CInt(docNo.Substring(0, 2))
                pubNo = docNo.Substring(2)
            End If

            If ccNr < 12 Then jccNo = "H" Else jccNo = "S"

            oldDocNo = jccNo

            If ccNr < 10 Then oldDocNo &= "0"

            oldDocNo = oldDocNo & ccNr.ToString & pubNo.TrimStart("0"c)

        End If

        Return oldDocNo
    End Function
End Class
