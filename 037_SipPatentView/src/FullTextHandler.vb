' Builds the rich-text view of a patent's full text and its document-number header, and hands each
' result to listeners through ViewEvent rather than writing to a control. Update walks the
' sections of a FullTextInfo in display order. AppendRTFSection emits each section as a caption
' line plus, when expanded, its body, and registers section and sort links in the same pass. Body
' text that is already RTF goes through ReplaceRTFColor, which renumbers its colour references
' against the shared document colour table.
Option Explicit On
Public Class FullTextHandler
    Public Event ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)
    Private meTextBox As BELTETO.TextHighlighting.ShRtfBox = Nothing
    ''' <summary>
    ''' Starts empty, so the family section gets only the fixed sort links until SetAddFldList
    ''' supplies extra fields.
    ''' </summary>
    Private meAddFldLst As SipServercomm.AdditionalFieldList = New SipServerComm.AdditionalFieldList()
    Public Sub SetAddFldList(ByVal addFldLst As SipServercomm.AdditionalFieldList)
        meAddFldLst = addFldLst
    End Sub
    ''' <summary>
    ''' The event is raised only after the lock is released. Any exception is reported and
    ''' swallowed, so no event is raised for a failed build.
    ''' </summary>
    Public Sub Update(ByVal inFT As FullTextInfo, ByVal inTextBox As BELTETO.TextHighlighting.ShRtfBox)
        Try
            Dim v As New TextChangeValue("", "txtPatentInfo")

            SyncLock Me
                meTextBox = inTextBox
                v.Text = CreateRTF(inFT, v.Links)
            End SyncLock


            RaiseEvent ViewEvent(Me, v, EventType.RTFChange)

        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Private Function CreateRTF(ByVal inFT As FullTextInfo, ByVal linkList As IxsaLix.Controls.SipFlatTextBox.LinkList) As Object
        Dim doc As New IxsaLix.Data.RTF.Document

        ' Missing sections are skipped. Every section after index 1 gets two leading line breaks,
        ' even when the title is absent.
        For i As Integer = 1 To inFT.Count
            If inFT.Contains(i) Then
                AppendRTFSection(doc, inFT.GetSection(i), i > 1, linkList)
            End If
        Next

        Return doc.RTF

    End Function

    Private Sub AppendRTFSection(ByVal rtfDoc As IxsaLix.Data.RTF.Document, ByVal ft As FullTextSection, ByVal newLine As Boolean, ByVal linkList As IxsaLix.Controls.SipFlatTextBox.LinkList)
        ' For a collapsed claims section after the first, this is two line breaks, the caption and
        ' "[+]". The trimmed form names the section link.
        Dim s As String = CStr(IIf(newLine, System.Environment.NewLine & System.Environment.NewLine, "") + ft.Caption + IIf(ft.Expanded, "[-]", "[+]"))
        Dim d As String
        Dim t As New IxsaLix.Data.RTF.Text(s, True)
        Dim orgDocRef As IxsaLix.Data.RTF.Text = Nothing
        Dim lgRef As IxsaLix.Data.RTF.Text = Nothing

        d = ""

        ' A machine-translation label is shown as is, while any other document number is prefixed
        ' with the localized "of".
        If ft.OrgDocNo.Equals(LngSelect.ExtendedInterface.MachineTranslation) Then
            d = "  (" & ft.OrgDocNo & ")"
        Else
            d = "  (" & LngSelect.ExtendedInterface.Of & " " & ft.OrgDocNo & ")"
        End If
        orgDocRef = New IxsaLix.Data.RTF.Text(d)
        lgRef = New IxsaLix.Data.RTF.Text("  (" & ft.LG.ToUpper & ")")

        t.LineSpace = 300
        orgDocRef.LineSpace = 300
        lgRef.LineSpace = 300

        t.Color = New IxsaLix.Data.RTF.Color(Color.FromArgb(255, 90, 90, 90))

        ' Titles have no caption, and the comment caption is hidden for users with TreeId 0.
        If ft.ShowCaption AndAlso Not (GlobMain.Glob.User.TreeId = 0 And ft.Type = FullTextType.Comment) Then
            rtfDoc.Elements.Add(t)
            If ft.LG.Length > 0 Then
            End If
            If ft.OrgDocNo.Length > 0 Then
                rtfDoc.Elements.Add(orgDocRef)
            End If
            linkList.Add(New SectionLink(ft.Type, s.Trim))
        End If

        If ft.Expanded Then
            If ft.Type = FullTextType.Family Then
                ' special patent family type.
                Dim rtfText As String = ft.Text
                Dim clrIdx As Integer

                ' Family text is already RTF, so its own colours are merged first. Its blue and
                ' gray placeholder markers then become indexes in the shared colour table, with
                ' those colours added when absent, and the off markers become the default \cf0.
                ReplaceRTFColor(rtfText, rtfDoc)
                clrIdx = rtfDoc.ColorTable.GetColorIndex(Color.Blue)
                Dim clrIdx2 As Integer = rtfDoc.ColorTable.GetColorIndex(Color.Gray)


                If clrIdx = -1 Then
                    rtfDoc.ColorTable.Add(IxsaLix.Data.RTF.Color.Blue)
                    clrIdx = rtfDoc.ColorTable.GetColorIndex(Color.Blue)
                End If

                If clrIdx2 = -1 Then
                    rtfDoc.ColorTable.Add(New IxsaLix.Data.RTF.Color(Color.Gray))
                    clrIdx2 = rtfDoc.ColorTable.GetColorIndex(Color.Gray)
                End If

                rtfText = rtfText.Replace("\##clrB1##", "\cf" & clrIdx.ToString).Replace("\##clrB0##", "\cf0")
                rtfText = rtfText.Replace("\##clrGRAY1##", "\cf" & clrIdx2.ToString).Replace("\##clrGRAY0##", "\cf0")

                rtfDoc.Elements.Add(New IxsaLix.Data.RTF.Text(Environment.NewLine))
                rtfDoc.Elements.Add(New IxsaLix.Data.RTF.RTFSource(rtfText))

                linkList.Add(New SortLink(Column.Doc, "Document:"))
                linkList.Add(New SortLink(Column.AppNo, "App No:"))
                linkList.Add(New SortLink(Column.LS, "LS:", "Legal Status"))
                linkList.Add(New SortLink(Column.Pub, "Published:"))
                linkList.Add(New SortLink(Column.Filed, "Filed:"))

                For Each addFld As SipServerComm.AdditionalField In meAddFldLst.Values
                    linkList.Add(New SortLink(CInt(addFld.Id), addFld.Name & ":"))
                Next
            Else
                ' Search words are marked only when the server option is set and the text is not a
                ' gray placeholder.
                If GlobMain.Glob.ServerOptions.ValBool("DownAreaMarkSrchWords") And (Not ft.MakeGray) Then
                    Dim rtfText As String = MarkSearchWords(ft.Text)
                    ReplaceRTFColor(rtfText, rtfDoc)
                    If ft.Bold Then
                        ' For the title, bold is switched on at each \fs18, bold-off codes are
                        ' turned back on, and the closing \par} ends bold instead. Otherwise the
                        ' closing \par} loses its paragraph break.
                        rtfText = rtfText.Replace("\fs18", "\fs18\b").Replace("\b0", "\b").Replace("\par}", "\b0}")
                    Else
                        rtfText = rtfText.Replace("\par}", "}")
                    End If
                    rtfDoc.Elements.Add(New IxsaLix.Data.RTF.Text(Environment.NewLine))
                    rtfDoc.Elements.Add(New IxsaLix.Data.RTF.RTFSource(rtfText))
                Else
                    ' CRLF is replaced before a lone CR or LF, so each pair becomes one \par
                    ' rather than two.
                    Dim s2 As String = ft.Text.Replace(vbCrLf, "\par ").Replace(vbLf & vbCr, "\par ").Replace(vbLf, "\par ").Replace(vbCr, "\par ")
                    Dim x As New IxsaLix.Data.RTF.Text(CStr(IIf(ft.ShowCaption, Environment.NewLine, "") + s2), ft.Bold)

                    x.LineSpace = 300
                    If ft.MakeGray Then x.Color = New IxsaLix.Data.RTF.Color(Color.Gray)
                    rtfDoc.Elements.Add(x)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Merges a foreign RTF fragment's colours into rtfDoc. The first pass turns each \cfN and
    ''' \highlightN into a #N# token, and the lookahead keeps \cf1 from matching inside \cf12. The
    ''' second pass adds each colour to rtfDoc if absent and swaps the token for that colour's index
    ''' there. The tokens stop a remapped code from being remapped again: if the fragment's index 1
    ''' is red and red is index 3 in rtfDoc, "\cf1" becomes "\cf#1#" and then "\cf3".
    ''' </summary>
    Private Sub ReplaceRTFColor(ByRef inText As String, ByVal rtfDoc As IxsaLix.Data.RTF.Document)
        Dim clrTable As IxsaLix.Data.RTF.ColorTable = IxsaLix.Data.RTF.Parser.GetColorTable(inText)
        Dim srcClr As IxsaLix.Data.RTF.Color
        Dim to1 As String
        Dim to2 As String
        Dim from1 As String
        Dim from2 As String

        For Each srcClr In clrTable.Values
            from1 = "\cf" & srcClr.Index.ToString
            to1 = "\cf#" & srcClr.Index.ToString & "#"

            from2 = "\highlight" & srcClr.Index.ToString
            to2 = "\highlight#" & srcClr.Index.ToString & "#"

            inText = Regex.Replace(Regex.Replace(inText, Regex.Escape(from1) & "(?![0-9])", to1), Regex.Escape(from2) & "(?![0-9])", to2)
        Next

        For Each srcClr In clrTable.Values
            If Not rtfDoc.ColorTable.ContainsKey(srcClr.sdColor) Then
                rtfDoc.ColorTable.Add(New IxsaLix.Data.RTF.Color(srcClr.sdColor))
            End If
            If Not rtfDoc.ColorTable.ContainsKey(srcClr.sdColor) Then
                rtfDoc.ColorTable.Add(New IxsaLix.Data.RTF.Color(srcClr.sdColor))
            End If

            to1 = "\cf#" & srcClr.Index.ToString & "#"
            from1 = "\cf" & rtfDoc.ColorTable.GetColorIndex(srcClr.sdColor).ToString

            to2 = "\highlight#" & srcClr.Index.ToString & "#"
            from2 = "\highlight" & rtfDoc.ColorTable.GetColorIndex(srcClr.sdColor).ToString

            inText = inText.Replace(to1, from1).Replace(to2, from2)
        Next

    End Sub
    ''' <summary>
    ''' Line breaks become {chr10} and {chr13} tokens while the highlighter runs. Its RTF returns
    ''' them with escaped braces, and they are turned into \par, pairs first so that CRLF yields a
    ''' single \par.
    ''' </summary>
    Private Function MarkSearchWords(ByRef inText As String) As String
        Dim t As String = ""
        Dim sr As New BELTETO.TextHighlighting.SearchFormattedTextWS

        If Not sr Is Nothing Then
            sr.Text = inText.Replace(vbLf, "{chr10}").Replace(vbCr, "{chr13}")
            sr.ClearResults(True)
            sr.NeedResearch = True
            t = sr.GetRtf
        End If

        If t.Length = 0 Then t = ""
        Return t.Replace("\{chr13\}\{chr10\}", "\par ").Replace("\{chr10\}\{chr13\}", "\par ").Replace("\{chr10\}", "\par ").Replace("\{chr13\}", "\par ")

    End Function
    ''' <summary>
    ''' Sends the full document number in blue, linked to the document id, to the "txtDocNo" box.
    ''' </summary>
    Public Sub SetDocNo(ByVal d As DocNoValue)
        Dim doc As New IxsaLix.Data.RTF.Document
        Dim docRef As New IxsaLix.Data.RTF.Text(d.FullDocNo, IxsaLix.Data.RTF.Color.Blue)
        Dim ls1Text As New IxsaLix.Data.RTF.Text("   (" & LngSelect.ExtendedInterface.PatentStatus & ": ")
        Dim ls2Text As IxsaLix.Data.RTF.Text
        Dim ls3Text As IxsaLix.Data.RTF.Text
        ls2Text = New IxsaLix.Data.RTF.Text(d.LsText, New IxsaLix.Data.RTF.Color(d.LsColor), True)
        ls3Text = New IxsaLix.Data.RTF.Text(")")

        doc.Elements.Add(docRef)

        If d.LsText.Trim.Length <> 0 Then
        End If

        Dim v As New TextChangeValue(doc.RTF, "txtDocNo")
        v.AddLink(d.DocId, d.FullDocNo)


        RaiseEvent ViewEvent(Me, v, EventType.RTFChange)
    End Sub
End Class
