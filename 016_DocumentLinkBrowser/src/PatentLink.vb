''' <summary>
''' Patent links of the document link browser: "patent://" followed by the patent number, with
''' "?family" when the link stands for the whole family.
''' </summary>
Public Class PatentLink

    ''' <summary> Builds the link of a patent number, e.g. "EP 1234567 B1" with family gives
    ''' "patent://EP 1234567 B1?family" </summary>
    Public Function GetPatentLink(ByVal patNo As String, ByVal withFamily As Boolean) As String
        If withFamily Then
            Return "patent://" & patNo & "?family"
        Else
            Return "patent://" & patNo
        End If
    End Function

    ''' <summary> The web address that shows the patent of a link: the search of the public patent
    ''' register Espacenet for its number, spaces removed </summary>
    Public Function GetPatentUrl(ByVal href As String) As String
        Dim patNo As String = DocumentLinkBrowserFunctions.GetPatentName(href, False).Replace(" ", "")
        Return "https://worldwide.espacenet.com/patent/search?q=pn%3D" & Uri.EscapeDataString(patNo)
    End Function

End Class
