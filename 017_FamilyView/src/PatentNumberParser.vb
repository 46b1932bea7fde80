''' <summary>
''' Turns a human-typed list of patent numbers into typePatNo entries: MakeList cuts the text into
''' tokens at the characters IsSep accepts, and SplitPatNo breaks each token into country code,
''' document number and kind code. GetMemIdListFromXml builds the same kind of entries from the cc,
''' dn and kd values of a patlist table instead. Both public functions return an ArrayList holding
''' boxed typePatNo values, one per token or row.
''' </summary>
Public Class PatentNumberParser

    Public Shared Function GetPatNoList(ByVal inText As String) As ArrayList
        'wandelt eine menschenlesbare Liste von Patentnummern in einen patNoTyp(ArrayList) um ####

        Dim patnoLst As New ArrayList 'die geparsten Patentnummern

        Dim inLst As New ArrayList() 'die Lst with dem was noch zu analysieren ist
        ' MakeList assigns a new list to its ByRef parameter, so inLst refers to that filled list
        ' afterwards.
        MakeList(inLst, inText)

        Dim token As String
        For Each token In inLst
            patnoLst.Add(SplitPatNo(token))
        Next

        Return patnoLst
    End Function

    Private Shared Function SplitPatNo(ByVal patNo As String) As typePatNo
        '** splits a patentNo into DoKKKKDD
        Dim CC As String
        Dim DocNo As String
        Dim KD As String
        SplitPatNo = New typePatNo
        CC = ""
        KD = ""
        DocNo = ""

        patNo = patNo.Trim()
        patNo = patNo.Replace(" ", "")

        ' A token shorter than four characters is kept whole as the document number, with empty
        ' country and kind codes.
        If patNo.Trim.Length < 4 Then
            DocNo = patNo
        Else
            'do CC and kd exist??
            CC = Microsoft.VisualBasic.Left(patNo, 2)
            KD = Microsoft.VisualBasic.Right(patNo, 2).Trim()

            ' The first two characters count as a country code only when neither is a digit, e.g.
            ' "E1234" gives CC "E1", which is then cleared because its second character is a
            ' digit.
            If IsNumeric(Mid(CC, 1, 1)) Then 'wenn die erste Stelle schon eine Zahl ist, kann die zweite auch keine CC sein oder die erste auch nicht?
                CC = ""
            ElseIf IsNumeric(Mid(CC, 2, 1)) Then
                CC = ""
            End If

            ' Two letters stay as the kind code, a digit followed by a letter keeps only the
            ' letter, and two digits mean no kind code, e.g. "US12345B" gives "5B" and then "B".
            If IsNumeric(Mid(KD, 1, 1)) Then
                If IsNumeric(Mid(KD, 2, 1)) Then
                    KD = ""
                Else
                    KD = Mid(KD, 2, 1)
                End If
            End If


            ' DocNo is what remains after cutting KD.Length characters from the end and CC.Length
            ' from the start: "EP1234567A1" (11 chars) gives Left 9 = "EP1234567", then Right 7 =
            ' "1234567".
            DocNo = Microsoft.VisualBasic.Left(patNo, patNo.Length - KD.Length)
            DocNo = Microsoft.VisualBasic.Right(DocNo, DocNo.Length - CC.Length)
        End If


        SplitPatNo.cc = UCase(CC.Trim())
        SplitPatNo.docNo = DocNo.Trim()
        SplitPatNo.kd = UCase(KD.Trim())
    End Function

    Private Shared Sub MakeList(ByRef inLst As ArrayList, ByVal inStr As String)
        'konvertiert eine menschenlesbare Patentnummernliste in eine Patentnummernliste
        Dim inChars As Char() = inStr.ToCharArray()

        Dim PatNo As String = ""
        Dim lastWasSep As Boolean

        inLst = New ArrayList()

        Dim l As Int64
        For l = 0 To inChars.Length - 1
            ' A run of separators ends the current token only once, so an empty token is never
            ' added.
            If IsSep(inChars(l).ToString()) Then
                If lastWasSep = False Then
                    If PatNo.Length <> 0 Then
                        inLst.Add(PatNo)
                        PatNo = ""
                    End If
                End If
                lastWasSep = True
            Else
                If lastWasSep = True Then
                    PatNo = inChars(l).ToString()
                Else
                    PatNo = PatNo & inChars(l).ToString()
                End If
                lastWasSep = False
            End If
        Next

        ' The last token has no trailing separator, so it is added here.
        If PatNo.Length <> 0 Then
            inLst.Add(PatNo)
        End If

    End Sub

    Public Shared Function GetMemIdListFromXml(ByVal inCond As String) As ArrayList

        Dim Conn As New IxsaLix.Data.XML.Manager
        GetMemIdListFromXml = New ArrayList
        Dim item As New typePatNo()

        Conn.Source = inCond

        ' An invalid source or a missing patlist table leaves the returned list empty.
        If Conn.IsValid Then
            If Conn.SetTable("patlist") Then
                Do While Conn.EOF = False
                    item = New typePatNo()
                    item.cc = Conn.Value("cc")
                    item.docNo = Conn.Value("dn")
                    item.kd = Conn.Value("kd")
                    GetMemIdListFromXml.Add(item)
                    Conn.MoveNext()

                Loop
            End If
        End If

    End Function

    Private Shared Function IsSep(ByVal c As String) As Boolean

        ' Spaces are not separators, so "EP 123 A1" stays one token, which SplitPatNo then joins;
        ' every other character falls through to a False result.
        If c = ";" Or c = "," Or c = vbCr Or c = vbLf Or c = "|" Then
            Return True
        End If

    End Function

    Public Structure typePatNo
        Dim cc As String
        Dim docNo As String
        Dim kd As String
    End Structure

End Class
