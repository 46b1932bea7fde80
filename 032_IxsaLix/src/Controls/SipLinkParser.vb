' Turns text with embedded link markup into RTF and a list of link records. GetRTF walks the text
' with FindTag and treats each two consecutive tags as one link element. ParseLink wraps that span
' in a root element and reads its inner text and its index, rgb, url and urlkey attributes. Text
' between links becomes plain runs and links become bold colored runs, all at the given font size,
' and the RTF Document builds the output from them.
Imports IxsaLix.Tools.UniqueKey
Imports IxsaLix.Diagnostics

Namespace Controls
''' -----------------------------------------------------------------------------
''' <summary>
''' Klasse zum Erkennen von Links im Text. Die Link markierungen müssen in
''' Form eines angedockten XML-Knotens vorliegen.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class SipLinkParser

    ''' <summary>
    ''' linkList is replaced by a new array with one entry per tag pair, in text order. It is empty
    ''' when no complete pair is found.
    ''' </summary>
    Public Shared Function GetRTF(ByVal inText As String, ByVal fontSize As Integer, ByRef linkList() As SipFlatTextBox.Link) As String
        Dim linkString As String
        Dim outLinks As List(Of SipFlatTextBox.Link)
        Dim tag_start As Integer
        Dim tag_end As Integer
        Dim link_start As Integer
        Dim link_end As Integer
        Dim outDoc As IxsaLix.Data.RTF.Document
        Dim plainCount As Integer
        Dim plainText As IxsaLix.Data.RTF.Text
        Dim myLinkText As IxsaLix.Data.RTF.Text
        Dim linkIndex As Integer
        Dim linkClr As Drawing.Color
        Dim linkUrl As String
        Dim linkKey As String

        ' Liste
        outLinks = New List(Of SipFlatTextBox.Link)()

        ' Ausgabe
        outDoc = New IxsaLix.Data.RTF.Document

        ' Anfang des ersten Tags suchen
        plainCount = 0
        tag_start = -1
        tag_end = 0
        ' Each search starts at tag_end. The first tag found gives the link's start in tag_start
        ' and its closing '>' in tag_end.
        While FindTag(inText, tag_end, tag_start, tag_end) = True

            link_start = -1
            link_end = -1

            ' The next tag after the first one's '>' closes the link. Trace for "ab<l>x</l>c":
            ' tag_start=2, tag_end=4, link_start=6, link_end=9.
            If FindTag(inText, tag_end, link_start, link_end) = False Then Exit While

            ' Link auslesen 
            linkIndex = -1
            linkClr = Drawing.Color.Blue
            linkUrl = ""
            linkKey = ""
            ' The span runs from the first '<' through the last '>'. In the trace above that is
            ' Substring(2, 8), which is "<l>x</l>".
            linkString = ParseLink(inText.Substring(tag_start, link_end + 1 - tag_start), linkIndex, linkClr, linkUrl, linkKey)
            ' A record is added even when ParseLink failed and returned empty text.
            outLinks.Add(New SipFlatTextBox.Link(CLng(linkIndex), linkString, linkUrl, linkKey))

            ' Text vor dem Link
            plainText = New IxsaLix.Data.RTF.Text(inText.Substring(plainCount, tag_start - plainCount))

            ' Link selber 
            myLinkText = New IxsaLix.Data.RTF.Text(linkString)
            myLinkText.Bold = True
            myLinkText.Color = New IxsaLix.Data.RTF.Color(linkClr)

            ' Font size
            myLinkText.FontSize = fontSize
            plainText.FontSize = fontSize

            ' Text und Link einfügen
            outDoc.Elements.Add(plainText)
            outDoc.Elements.Add(myLinkText)

            ' Variablen definieren
            plainCount = link_end + 1
            ' Both counters move past the link, to 10 in the trace, so the next search and the
            ' next plain run start after it.
            tag_end = plainCount

        End While

        ' Text after the last complete pair, such as "c" in the trace, becomes a final plain run.
        If inText.Length > plainCount Then
            ' Letztes Stück Text einfügen
            myLinkText = New IxsaLix.Data.RTF.Text(inText.Substring(plainCount))
            myLinkText.FontSize = fontSize
            outDoc.Elements.Add(myLinkText)

        End If

        ' Link-Liste
        linkList = outLinks.ToArray()

        ' RTF abrufen und zurückgeben
        Return outDoc.RTF

    End Function

    Private Shared Function FindTag(ByVal inText As String, ByVal start As Integer, ByRef p1 As Integer, ByRef p2 As Integer) As Boolean
        p1 = inText.IndexOf("<", start)
        If p1 > -1 Then p2 = inText.IndexOf(">", p1)
        ' If no '<' is found, p2 keeps its earlier value, but the result is still False.
        Return p1 > -1 And p2 > -1
    End Function

    Private Shared Function ParseLink(ByVal inText As String, ByRef outIndex As Integer, ByRef outClr As Drawing.Color, ByRef outUrl As String, ByRef outLinkKey As String) As String
        Dim xml As String
        Dim outXml As System.Xml.XmlDocument
        Dim linkText As String
        Dim indexString As String
        Dim rgbArr() As String
        Dim rgbString As String

        ' The wrapper gives a single root, so FirstChild is the root and FirstChild.FirstChild is
        ' the link element.
        xml = "<xml>" & inText & "</xml>"
        linkText = ""

        Try

            outXml = New System.Xml.XmlDocument
            outXml.XmlResolver = Nothing
            outXml.LoadXml(xml)

            linkText = outXml.FirstChild.FirstChild.InnerText

            ' Link Index
            If outXml.FirstChild.FirstChild.Attributes("index") Is Nothing Then
                ' A missing or non-integer index gets a new key from UniqueKey.CreateKey.
                outIndex = IxsaLix.Tools.UniqueKey.CreateKey()
            Else
                indexString = outXml.FirstChild.FirstChild.Attributes("index").Value
                If Integer.TryParse(indexString, outIndex) Then
                    ' outIndex holds the parsed value
                Else
                    outIndex = IxsaLix.Tools.UniqueKey.CreateKey()
                End If
            End If

            ' Link Farbwert
            If outXml.FirstChild.FirstChild.Attributes("rgb") Is Nothing Then
                outClr = Drawing.Color.Blue
            Else
                rgbString = outXml.FirstChild.FirstChild.Attributes("rgb").Value
                rgbArr = rgbString.Split(","c)
                ' rgb must hold three comma-separated integers, and alpha is fixed at 255. For
                ' example, "255,0,0" gives red. Fewer than three parts or non-numeric values throw
                ' and are caught below.
                outClr = Drawing.Color.FromArgb(255, Convert.ToInt32(rgbArr(0)), Convert.ToInt32(rgbArr(1)), Convert.ToInt32(rgbArr(2)))
            End If

            ' Link Url
            If outXml.FirstChild.FirstChild.Attributes("url") Is Nothing Then
                outUrl = ""
            Else
                outUrl = outXml.FirstChild.FirstChild.Attributes("url").Value
            End If

            ' Link Key
            If outXml.FirstChild.FirstChild.Attributes("urlkey") Is Nothing Then
                outLinkKey = ""
            Else
                outLinkKey = outXml.FirstChild.FirstChild.Attributes("urlkey").Value
            End If

        Catch ex As Exception
            ' On any failure the error is reported and empty link text is returned. The ByRef
            ' outputs keep whatever was already set, or else the caller's defaults.
            ErrorReporting.ReportError(ex)
            linkText = ""
        End Try

        Return linkText

    End Function

End Class
End Namespace
