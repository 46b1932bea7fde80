' Turns free text containing patent numbers into a list of BasicPatentDocument objects, each with
' a country code, a number and a kind code. parseList cleans the text and scans it one character
' at a time into a two-letter country buffer and a number buffer. It hands each finished entry to
' handleInputEntry, which splits off the kind with getKd, can normalise the number with
' parseDocNumber, and in extend mode expands the kind through extendKds and filters the variants
' by country, number length and kind. Each distinct entry becomes a key in a dictionary that is
' rebuilt on every call, and the value holds the documents that entry produced. The result list is
' those values flattened, and the caller can also receive the dictionary itself. The mode flags
' given to the constructor decide which steps run, and malformed entries raise ParseException with
' a span in the cleaned text.
Imports System.IO

Namespace common
    Public Class PatListParser
        ''' <summary>
        ''' Flag values, combined with Or and tested by isMode. KD_EXTEND is 3, so it also carries
        ''' the KD_REQUIRED bit: a parser built with KD_EXTEND answers true for KD_REQUIRED, but one
        ''' built with KD_REQUIRED alone does not count as extending. NB_PARSE is a separate bit, so
        ''' NB_PARSE Or KD_EXTEND (7) turns on all three behaviours.
        ''' </summary>
        Public Enum eOpMode As Integer
            NONE = 0
            KD_REQUIRED = 1
            KD_EXTEND = 1 Or 2
            NB_PARSE = 4
        End Enum

        ''' <summary>
        ''' Set once in the constructor and read only through isMode.
        ''' </summary>
        Dim m_lOpMode As eOpMode = eOpMode.NONE
        ''' <summary>
        ''' This is an index into the cleaned string from preparsedInput, not into the caller's raw
        ''' text, because slashes, dots, tabs and outer whitespace are removed first. It points at
        ''' the character just handled.
        ''' </summary>
        Dim m_lPos As Long 'current input position
        ''' <summary>
        ''' Position of the separator that ended the last accepted entry; together with m_lPos it
        ''' gives the start and length that ParseException reports.
        ''' </summary>
        Dim m_lErrStartPos As Long
        ''' <summary>
        ''' Each key is one distinct parsed entry, and its list holds the documents that entry adds
        ''' to the result. That list can stay empty when every kind variant is filtered out.
        ''' </summary>
        Dim m_oExtKdMap As Dictionary(Of BasicPatentDocument, List(Of BasicPatentDocument))

        Public Sub New(lOpMode As eOpMode)
            m_lOpMode = lOpMode
        End Sub
        ''' <summary>
        ''' True only when every bit of the given flag is set in the mode, not merely some of them.
        ''' For example, mode KD_REQUIRED (1) tested against KD_EXTEND (3) gives 1 And 3 = 1, which
        ''' differs from 3, so the result is false.
        ''' </summary>
        Private Function isMode(lOpMode As eOpMode) As Boolean
            Return (m_lOpMode And lOpMode) = lOpMode
        End Function
        ''' <summary>
        ''' Reads entries of the form country, number, optional kind, separated by any character
        ''' other than a letter, digit or space. Spaces inside an entry are ignored, so "ep 1234567
        ''' b1" and "EP1234567B1" yield the same entry. A ParseException from handleInputEntry is
        ''' not caught here, so it leaves oExtKdMap unassigned and no list is returned.
        ''' </summary>
        Public Function parseList(sInput As String, Optional ByRef oExtKdMap As Dictionary(Of BasicPatentDocument, List(Of BasicPatentDocument)) = Nothing) As List(Of BasicPatentDocument)
            'pre-parse input
            'delete whitespaces, slashes & dots
            Dim sReader = New StringReader(preparsedInput(sInput))

            ' Read returns -1 at the end of the text, which drives both the empty-input check and
            ' the loop condition.
            Dim lCh = sReader.Read 'read first char of input
            Dim cCh As Char
            Dim sCcBuf As String = ""
            Dim sDocBuf As String = ""
            ' Replaced on every call so one parser instance can be reused; a dictionary already
            ' handed to a caller by an earlier call is not touched.
            m_oExtKdMap = New Dictionary(Of BasicPatentDocument, List(Of BasicPatentDocument))
            m_lPos = 0
            m_lErrStartPos = 0

            ' Reached only when nothing remains after cleaning, for example input made only of
            ' dots and slashes. The user gets a format hint, and oExtKdMap keeps whatever the
            ' caller passed in.
            If lCh < 0 Then
                MessageBox.MBox("Please input document numbers you want to download in the format <CC> <DOCNO> <KD> <ENTER>.", MessageBox.SipmboxStyle.vbInformation, "", "", 0, 0)
                Return New List(Of BasicPatentDocument)
            End If

            'if a line has 1 or more chars except space and one of cc and num is not correct, report error

            Do While lCh >= 0
                ' Uppercasing before the range tests lets lowercase country codes and kinds
                ' through. lCh is rebuilt from the uppercased character so the tests below see the
                ' new code.
                cCh = Char.ToUpper(Chr(lCh))
                lCh = Asc(cCh)
                ' 32 is the space character; it is skipped without ending the current entry.
                If lCh <> 32 Then
                    ' Digits (48 to 57) and capital letters (65 to 90) are entry content. Any
                    ' other character, such as a line break or a comma, ends the entry.
                    If lCh >= 48 And lCh <= 57 Or lCh >= 65 And lCh <= 90 Then
                        ' Letters fill the country buffer until it holds two, wherever they
                        ' appear, and only after that go to the number buffer. In "US RE46861 E2"
                        ' the country is US and the number buffer becomes RE46861E2, from which
                        ' getKd later splits the trailing E2. Digits never go to the country
                        ' buffer.
                        If sCcBuf.Length < 2 And lCh >= 65 And lCh <= 90 Then
                            sCcBuf = sCcBuf & cCh
                        Else
                            sDocBuf = sDocBuf & cCh
                        End If
                    Else
                        'add document into return list
                        If sDocBuf.Length > 0 Then
                            ' A separator that meets an empty number buffer does nothing. Country
                            ' letters collected so far therefore carry over to the next number,
                            ' and runs of separators such as CR LF add no empty entries.
                            ' handleInputEntry clears both buffers through ByRef.
                            handleInputEntry(sCcBuf, sDocBuf)

                            ' The next entry's error span starts at this separator.
                            m_lErrStartPos = m_lPos
                        End If
                    End If

                End If

                lCh = sReader.Read
                ' Keeps m_lPos equal to the index of the character just read.
                m_lPos += 1
            Loop

            ' Handles the last entry when the text ends without a separator.
            If sDocBuf.Length > 0 Then
                handleInputEntry(sCcBuf, sDocBuf)
            End If

            ' The caller receives the same dictionary object that was filled during parsing.
            oExtKdMap = m_oExtKdMap
            Dim oTmpList As List(Of BasicPatentDocument)
            Dim oDoc As BasicPatentDocument = Nothing
            parseList = New List(Of BasicPatentDocument)

            ' Only the values are returned, never the keys. In extend mode only the filtered
            ' variants appear, and an entry whose list stayed empty adds nothing.
            For Each oTmpList In m_oExtKdMap.Values
                For Each oDoc In oTmpList
                    parseList.Add(oDoc)
                Next oDoc
            Next oTmpList

        End Function

        ''' <summary>
        ''' Turns one buffered entry into a map key and its result list. Both buffers are ByRef and
        ''' are cleared in Finally, so the caller's buffers are empty afterwards whether the entry
        ''' was accepted, skipped as a duplicate or rejected with an exception.
        ''' </summary>
        Private Sub handleInputEntry(ByRef sCcBuf As String, ByRef sDocBuf As String)
            Dim blUSValNums As Boolean
            Dim oDoc As BasicPatentDocument
            Dim lstDocs As List(Of BasicPatentDocument)
            Dim sKd As String
            Try
                ' An entry needs exactly two letters for its country. A bare "123", for instance,
                ' raises ParseException covering the text since the last accepted entry.
                If sCcBuf.Length <> 2 Then
                    Throw New ParseException(m_lErrStartPos, m_lPos - m_lErrStartPos, Language.getTxt(1046) + " " + m_lPos.ToString)
                End If

                ' getKd also shortens sDocBuf, so the number stored next no longer contains the
                ' kind.
                sKd = getKd(sDocBuf)
                oDoc = New BasicPatentDocument
                oDoc.cc = sCcBuf
                oDoc.docno = sDocBuf
                oDoc.kd = sKd

                ' The number is normalised before the duplicate check, so two spellings such as EP
                ' 0123 A and EP 123 A are both compared as 123. Whether two keys then match
                ' depends on how BasicPatentDocument compares.
                If isMode(eOpMode.NB_PARSE) Then
                    oDoc = parseDocNumber(oDoc)
                End If
                ' The duplicate test uses the dictionary's key comparison of BasicPatentDocument.
                ' Exit Sub inside Try still runs Finally.
                If m_oExtKdMap.ContainsKey(oDoc) Then
                    'omit duplicate entry
                    Exit Sub
                Else
                    lstDocs = New List(Of BasicPatentDocument)
                    ' The key is added before any variant is produced, so a later identical entry
                    ' is skipped even if this one ends with an empty list.
                    m_oExtKdMap.Add(oDoc, lstDocs)
                    ' Reached only when both bit 1 and bit 2 are set in the mode.
                    If isMode(eOpMode.KD_EXTEND) Then
                        ' A number containing letters, such as RE46861 or D0425717, selects the
                        ' letter-based US rules below instead of the length-based ones.
                        If IsNumeric(oDoc.docno) Then
                            blUSValNums = False
                        Else
                            blUSValNums = True
                        End If

                        ' Each variant from extendKds keeps the original country and number but
                        ' carries one candidate kind. The checks below keep a variant only if that
                        ' kind suits its country and number length. The loop reuses oDoc, which
                        ' works here because the key is already stored and the sub exits right
                        ' after the loop.
                        For Each oDoc In extendKds(oDoc)
                            'filter out doubtful document numbers									 
                            If oDoc.cc = "DE" Then
                                'DE 8461060 U, DE 29803476 U 
                                'DE 60120775 C  DE 60120775 T T1
                                'DE 3441731 C, DE 19511833 C, DE 19912407 T1, DE 4110009 U			
                                '	DE 102007003592 I2
                                'DE 102010030028 A1, DE 112011000557 T5, DE 112010002416 T5							
                                If oDoc.docno.Length = 3 AndAlso (oDoc.kd = "U" Or oDoc.kd = "C") Then
                                    lstDocs.Add(oDoc)
                                End If

                                ' For DE the checks go by number length, and lengths 7, 8 and 12
                                ' are further split by their leading digits. Length 11 keeps any
                                ' kind, while lengths 1, 2, 9, 10 and above 12 match no check, so
                                ' those variants are dropped. The lengths differ between checks,
                                ' so a variant is added at most once.
                                If oDoc.docno.Length = 4 AndAlso (oDoc.kd = "C" Or oDoc.kd = "U" Or oDoc.kd = "T1") Then
                                    lstDocs.Add(oDoc)
                                End If

                                'DE 3441731 C, DE 19511833 C, DE 19912407 T1, DE 4110009 U						
                                If oDoc.docno.Length = 5 AndAlso (oDoc.kd = "B" Or oDoc.kd = "C" Or oDoc.kd = "T1" Or oDoc.kd = "U") Then
                                    lstDocs.Add(oDoc)
                                End If
                                'Reconfirmed in combined file : (DE kd=B (101) or C (12024) or T1 (738) or U (2482)), len=6
                                If oDoc.docno.Length = 6 AndAlso (oDoc.kd = "B" Or oDoc.kd = "C" Or oDoc.kd = "I2" Or oDoc.kd = "T1" Or oDoc.kd = "U") Then
                                    lstDocs.Add(oDoc)
                                End If
                                ' Seven digits are split by a leading 10, 20, 60 or anything else.
                                ' For example, DE 1234567 C starts with 12, falls into the last
                                ' branch where C is listed, and is kept.
                                If oDoc.docno.Length = 7 Then
                                    If oDoc.docno.StartsWith("10") Then
                                        If oDoc.kd = "B" Or oDoc.kd = "B1" Or oDoc.kd = "C" Or oDoc.kd = "C2" Or oDoc.kd = "T1" Or oDoc.kd = "U" Then
                                            lstDocs.Add(oDoc)
                                        End If

                                    ElseIf oDoc.docno.StartsWith("20") Then
                                        If oDoc.kd = "A" Or oDoc.kd = "A1" Or oDoc.kd = "B" Or oDoc.kd = "B1" _
                                            Or oDoc.kd = "B2" Or oDoc.kd = "B3" Or oDoc.kd = "C" Or oDoc.kd = "C1" Or oDoc.kd = "C2" _
                                            Or oDoc.kd = "C3" Or oDoc.kd = "T1" Or oDoc.kd = "U" Then
                                            lstDocs.Add(oDoc)
                                        End If

                                    ElseIf oDoc.docno.StartsWith("60") Then
                                        If oDoc.kd = "T1" Then
                                            lstDocs.Add(oDoc)
                                        End If

                                    Else
                                        If oDoc.kd = "A" Or oDoc.kd = "A1" Or oDoc.kd = "A8" _
                                            Or oDoc.kd = "B" Or oDoc.kd = "B1" Or oDoc.kd = "B2" Or oDoc.kd = "B3" _
                                            Or oDoc.kd = "C" Or oDoc.kd = "C1" Or oDoc.kd = "C2" Or oDoc.kd = "C3" Or oDoc.kd = "C4" _
                                            Or oDoc.kd = "C8" Or oDoc.kd = "C9" Or oDoc.kd = "D1" Or oDoc.kd = "D2" _
                                            Or oDoc.kd = "T" Or oDoc.kd = "T0" Or oDoc.kd = "T1" Or oDoc.kd = "T2" _
                                            Or oDoc.kd = "T3" Or oDoc.kd = "T4" Or oDoc.kd = "T8" Or oDoc.kd = "T9" _
                                            Or oDoc.kd = "U" Or oDoc.kd = "U1" Or oDoc.kd = "U9" Then
                                            lstDocs.Add(oDoc)
                                        End If
                                    End If

                                End If

                                'reconfirmed in combined file: len=8
                                If oDoc.docno.Length = 8 Then
                                    ' Eight digits follow the same split. DE 19511833 C starts
                                    ' with 19, so the last branch applies, C is listed and the
                                    ' variant is kept. A number starting with 20 keeps only U1, U8
                                    ' and U9.
                                    If oDoc.docno.StartsWith("10") Then
                                        If oDoc.kd = "A" Or oDoc.kd = "A1" Or oDoc.kd = "A5" _
                                        Or oDoc.kd = "A8" Or oDoc.kd = "A9" Or oDoc.kd = "B3" _
                                        Or oDoc.kd = "B4" Or oDoc.kd = "B8" Or oDoc.kd = "B9" Or oDoc.kd = "C1" _
                                        Or oDoc.kd = "C2" Or oDoc.kd = "C5" Or oDoc.kd = "C8" Or oDoc.kd = "C9" _
                                        Or oDoc.kd = "D2" Or oDoc.kd = "I1" Or oDoc.kd = "I2" Or oDoc.kd = "T0" Or oDoc.kd = "T1" _
                                        Or oDoc.kd = "T5" Then
                                            lstDocs.Add(oDoc)
                                        End If
                                    ElseIf oDoc.docno.StartsWith("20") Then
                                        If oDoc.kd = "U1" Or oDoc.kd = "U8" Or oDoc.kd = "U9" Then
                                            lstDocs.Add(oDoc)
                                        End If
                                    ElseIf oDoc.docno.StartsWith("60") Then
                                        If oDoc.kd = "C5" Or oDoc.kd = "D1" Or oDoc.kd = "T2" Or oDoc.kd = "T3" Or oDoc.kd = "T4" _
                                            Or oDoc.kd = "T8" Or oDoc.kd = "T9" Then
                                            lstDocs.Add(oDoc)
                                        End If
                                    Else
                                        If oDoc.kd = "A" Or oDoc.kd = "A1" Or oDoc.kd = "A5" _
                                            Or oDoc.kd = "A8" Or oDoc.kd = "A9" Or oDoc.kd = "B3" _
                                            Or oDoc.kd = "B4" Or oDoc.kd = "B8" Or oDoc.kd = "B9" Or oDoc.kd = "C" _
                                            Or oDoc.kd = "C1" Or oDoc.kd = "C2" Or oDoc.kd = "C3" Or oDoc.kd = "C4" _
                                            Or oDoc.kd = "C5" Or oDoc.kd = "C8" Or oDoc.kd = "C9" Or oDoc.kd = "D2" _
                                            Or oDoc.kd = "I1" Or oDoc.kd = "I2" Or oDoc.kd = "T0" Or oDoc.kd = "T1" _
                                            Or oDoc.kd = "T2" Or oDoc.kd = "T3" Or oDoc.kd = "T4" Or oDoc.kd = "T5" _
                                            Or oDoc.kd = "T8" Or oDoc.kd = "T9" Or oDoc.kd = "U1" Or oDoc.kd = "U8" Or oDoc.kd = "U9" Then
                                            lstDocs.Add(oDoc)
                                        End If
                                    End If
                                End If

                                'for all jp
                                If oDoc.docno.Length = 11 Then
                                    lstDocs.Add(oDoc)
                                End If

                                ' Twelve digits are tested against each prefix in turn. The
                                ' prefixes are distinct, so at most one check adds the variant,
                                ' and an unlisted prefix such as 13 drops it. DE 102010030028 A1
                                ' starts with 10, A1 is listed, so it is kept.
                                If oDoc.docno.Length = 12 Then
                                    If oDoc.docno.StartsWith("60") AndAlso (oDoc.kd = "C5" Or oDoc.kd = "D1" Or oDoc.kd = "T2" _
                                               Or oDoc.kd = "T3" Or oDoc.kd = "T4" Or oDoc.kd = "T8" Or oDoc.kd = "T9") Then

                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.StartsWith("50") AndAlso (oDoc.kd = "D1" Or oDoc.kd = "T2") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.StartsWith("21") AndAlso (oDoc.kd = "U8" Or oDoc.kd = "U9" Or oDoc.kd = "U1") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.StartsWith("20") AndAlso (oDoc.kd = "U1" Or oDoc.kd = "U8" Or oDoc.kd = "U9") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.StartsWith("12") AndAlso (oDoc.kd = "I1" Or oDoc.kd = "I2") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.StartsWith("11") AndAlso (oDoc.kd = "A1" Or oDoc.kd = "A5" _
                                            Or oDoc.kd = "A8" Or oDoc.kd = "B3" _
                                            Or oDoc.kd = "B4" Or oDoc.kd = "B8" Or oDoc.kd = "D2" _
                                            Or oDoc.kd = "T1" Or oDoc.kd = "T5" _
                                            Or oDoc.kd = "T8" Or oDoc.kd = "T9") Then

                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.StartsWith("10") AndAlso (oDoc.kd = "A1" Or oDoc.kd = "A8" _
                                            Or oDoc.kd = "A9" Or oDoc.kd = "B3" _
                                            Or oDoc.kd = "B4" Or oDoc.kd = "B8" Or oDoc.kd = "B9" Or oDoc.kd = "C5" _
                                            Or oDoc.kd = "C8" Or oDoc.kd = "C9") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                End If

                            End If

                            ' For EP, lengths 1 to 5 keep B2, A and A0, and lengths 6 and 7 check
                            ' their own lists. Lengths 8 and 11 keep any kind, and lengths 9, 10
                            ' and above 11 are dropped. EP 1234567 B1 is kept, but EP 1234567 A is
                            ' not, because A is missing from the length-7 list.
                            If oDoc.cc = "EP" Then
                                If oDoc.docno.Length >= 1 And oDoc.docno.Length < 6 AndAlso (oDoc.kd = "B2" Or oDoc.kd = "A" Or oDoc.kd = "A0") Then
                                    lstDocs.Add(oDoc)
                                End If
                                If oDoc.docno.Length = 6 AndAlso (oDoc.kd = "A" Or oDoc.kd = "A1" Or oDoc.kd = "A2" Or oDoc.kd = "A3" _
                            Or oDoc.kd = "A9" Or oDoc.kd = "B1" Or oDoc.kd = "B2" Or oDoc.kd = "B3" Or oDoc.kd = "B8" Or oDoc.kd = "B9") Then
                                    lstDocs.Add(oDoc)
                                End If
                                If oDoc.docno.Length = 7 AndAlso (oDoc.kd = "A1" Or oDoc.kd = "A2" Or oDoc.kd = "A3" _
                                            Or oDoc.kd = "A4" Or oDoc.kd = "A8" Or oDoc.kd = "A9" Or oDoc.kd = "B1" Or oDoc.kd = "B2" Or oDoc.kd = "B3" _
                                            Or oDoc.kd = "B8" Or oDoc.kd = "B9") Then
                                    lstDocs.Add(oDoc)
                                End If
                                If oDoc.docno.Length = 8 Then
                                    lstDocs.Add(oDoc)
                                End If
                                If oDoc.docno.Length = 11 Then
                                    lstDocs.Add(oDoc)
                                End If
                            End If

                            'for wo
                            If oDoc.cc = "WO" Then
                                ' For WO, lengths 7, 9 and 10 check their own lists, lengths 8 and
                                ' 11 keep any kind, and all other lengths are dropped.
                                If oDoc.docno.Length = 7 AndAlso (oDoc.kd = "A" Or oDoc.kd = "A1" Or oDoc.kd = "A2" Or oDoc.kd = "A3" _
                                            Or oDoc.kd = "A8" Or oDoc.kd = "A9" Or oDoc.kd = "B1") Then
                                    lstDocs.Add(oDoc)
                                End If
                                If oDoc.docno.Length = 9 AndAlso (oDoc.kd = "A1" Or oDoc.kd = "A2" Or oDoc.kd = "A3" Or oDoc.kd = "A8" Or oDoc.kd = "A9" _
                                            Or oDoc.kd = "B1" Or oDoc.kd = "K1") Then
                                    lstDocs.Add(oDoc)
                                End If
                                If oDoc.docno.Length = 8 Then
                                    lstDocs.Add(oDoc)
                                End If
                                If oDoc.docno.Length = 10 AndAlso (oDoc.kd = "A1" Or oDoc.kd = "A2" Or oDoc.kd = "A3" Or oDoc.kd = "A4" _
                                                Or oDoc.kd = "A8" Or oDoc.kd = "A9" Or oDoc.kd = "B1") Then
                                    lstDocs.Add(oDoc)
                                End If
                                If oDoc.docno.Length = 11 Then
                                    lstDocs.Add(oDoc)
                                End If

                            End If

                            ' US variants go through one of two rule sets, chosen by blUSValNums
                            ' above.
                            If oDoc.cc = "US" Then
                                If blUSValNums Then
                                    'US 07641493 B1, US 7641493 B2
                                    'US RE46861 E2   
                                    'US RE16071 E 
                                    'US D0425717 S , D453425 S1
                                    'US 4594506 A , US A20060051414 A1
                                    If oDoc.docno.Contains("A") AndAlso oDoc.kd = "I3" Then
                                        lstDocs.Add(oDoc)
                                    End If

                                    If oDoc.docno.Contains("B") AndAlso (oDoc.kd = "I5" Or oDoc.kd = "I4") Then
                                        lstDocs.Add(oDoc)
                                    End If

                                    If oDoc.docno.Contains("D") AndAlso (oDoc.kd = "S" Or oDoc.kd = "S1") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.Contains("H") AndAlso (oDoc.kd = "H" Or oDoc.kd = "H1") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.Contains("RE") AndAlso (oDoc.kd = "S" Or oDoc.kd = "E" Or oDoc.kd = "E1" _
                                                                        Or oDoc.kd = "F1" Or oDoc.kd = "F2") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.Contains("X") Then   'US X044451 I1
                                        If oDoc.kd = "I1" Then
                                            lstDocs.Add(oDoc)
                                        End If
                                    End If
                                Else
                                    ' In the numeric set, lengths 3 to 7 and 10 check their own
                                    ' lists, lengths 8 and 11 keep any kind, and other lengths
                                    ' such as 9 are dropped. With NB_PARSE an 8-digit US number
                                    ' has already become 11 characters, so it keeps every kind.
                                    If oDoc.docno.Length = 3 AndAlso (oDoc.kd = "A" Or oDoc.kd = "E" Or oDoc.kd = "H") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    'US 065875 H, US 451424 A
                                    If oDoc.docno.Length = 4 AndAlso (oDoc.kd = "A" Or oDoc.kd = "H" Or oDoc.kd = "P" _
                                                                          Or oDoc.kd = "P2" Or oDoc.kd = "P3") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    'US 5123204 A, US 5123204 B1, US 6112521 E, US 6112521 E
                                    If oDoc.docno.Length = 5 AndAlso (oDoc.kd = "A" Or oDoc.kd = "B1" _
                                                                    Or oDoc.kd = "E" Or oDoc.kd = "H" Or oDoc.kd = "C2" _
                                                                    Or oDoc.kd = "P" Or oDoc.kd = "H1" Or oDoc.kd = "P2" Or oDoc.kd = "P3") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.Length = 6 AndAlso (oDoc.kd = "A" Or oDoc.kd = "A1" Or oDoc.kd = "E" _
                                                                    Or oDoc.kd = "E1" Or oDoc.kd = "I5" Or oDoc.kd = "S" Or oDoc.kd = "S1") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.Length = 7 AndAlso (oDoc.kd = "A" Or oDoc.kd = "A1" Or oDoc.kd = "A2" _
                                                                    Or oDoc.kd = "A9" Or oDoc.kd = "B1" Or oDoc.kd = "B2" _
                                                                    Or oDoc.kd = "B3" Or oDoc.kd = "C1" Or oDoc.kd = "C2" _
                                                                    Or oDoc.kd = "I5") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.Length = 8 Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    'US 05861232 P1
                                    If oDoc.docno.Length = 10 AndAlso (oDoc.kd = "A1" Or oDoc.kd = "A2" _
                                                                    Or oDoc.kd = "A9" Or oDoc.kd = "B1" Or oDoc.kd = "B2" _
                                                                    Or oDoc.kd = "P1" Or oDoc.kd = "P2" Or oDoc.kd = "P3" Or oDoc.kd = "H1") Then
                                        lstDocs.Add(oDoc)
                                    End If
                                    If oDoc.docno.Length = 11 Then
                                        lstDocs.Add(oDoc)
                                    End If

                                End If
                            ElseIf oDoc.cc <> "DE" And oDoc.cc <> "EP" And oDoc.cc <> "WO" Then
                                ' Countries other than DE, EP, WO and US keep every variant that
                                ' extendKds returns.
                                lstDocs.Add(oDoc)
                            End If
                        Next oDoc
                        ' Skips the kind-required check and the single add below, so in extend
                        ' mode a missing kind is not an error. An entry with no kind and no
                        ' candidates from extendKds therefore yields nothing.
                        Exit Sub
                    End If
                End If

                ' Reached only outside extend mode. With mode KD_REQUIRED a number without a kind,
                ' such as EP 1234567, is rejected; otherwise it is kept with an empty kind.
                If sKd.Length = 0 And isMode(eOpMode.KD_REQUIRED) Then
                    Throw New ParseException(m_lErrStartPos, m_lPos - m_lErrStartPos, Language.getTxt(1046) + " " + m_lPos.ToString + vbNewLine + "Kd is required.")
                End If
                ' Outside extend mode an entry contributes exactly this one document.
                lstDocs.Add(oDoc)
            Finally
                sCcBuf = ""
                sDocBuf = ""
                sKd = ""
            End Try
        End Sub

        'retrieve possible kds for cc and kd of doc => clone doc and replace kd with next possible kd
        Private Function extendKds(oDoc As BasicPatentDocument) As List(Of BasicPatentDocument)
            Dim oNwDoc As BasicPatentDocument
            Dim lsKd As String
            ' ConstKdMat.getCcKds supplies the candidate kinds for the document's country and
            ' given kind; which kinds those are is decided there.
            Dim oKdMat = New ConstKdMat

            extendKds = New List(Of BasicPatentDocument)

            For Each lsKd In oKdMat.getCcKds(oDoc.cc, oDoc.kd)
                ' Each candidate is a new document built from oDoc with only kd replaced, so oDoc,
                ' which is the map key, keeps its own kind.
                oNwDoc = New BasicPatentDocument(oDoc)
                oNwDoc.kd = lsKd
                extendKds.Add(oNwDoc)
            Next lsKd

            ' When the table offers nothing, an entry that had a kind falls back to itself alone,
            ' and an entry without a kind yields an empty list.
            If extendKds.Count = 0 And oDoc.kd.Length > 0 Then extendKds.Add(oDoc)

        End Function

        'repair docno errors and incompatibilities of user input and the proprietary db format
        Private Function parseDocNumber(oDoc As BasicPatentDocument) As BasicPatentDocument
            ' lYr also serves as the throwaway target of the first WO TryParse.
            Dim lYr As Long = -1
            Dim lNum As Long = -1

            Dim sYr As String
            Dim sCc = oDoc.cc
            Dim sDocNumber = oDoc.docno
            Dim sNwNum As String
            Dim sNwYrNum As String
            Dim sKd As String = oDoc.kd
            Dim oTools As IsTools = New IsTools

            sDocNumber = sDocNumber.Replace("/", "")

            ' US numbers keep their leading zeros. Eight characters get "200" in front, so
            ' 12345678 becomes 20012345678. Nine or more keep the first four and the last six, so
            ' 20060051414 becomes 2006051414. Shorter numbers are unchanged.
            If sCc = "US" Then
                If sDocNumber.Length = 8 Then
                    sDocNumber = "200" + sDocNumber
                Else
                    If sDocNumber.Length >= 9 Then sDocNumber = sDocNumber.Substring(0, 4) + sDocNumber.Substring(sDocNumber.Length - 6)
                End If
            Else
                If sCc = "WO" Then
                    ' An 11-character WO number becomes its first four plus its last six
                    ' characters, so 20020012345 becomes 2002012345.
                    If sDocNumber.Length = 11 Then
                        sDocNumber = sDocNumber.Substring(0, 4) + sDocNumber.Substring(sDocNumber.Length - 6)
                    End If

                Else
                    ' Numbers from other countries lose their leading zeros. A number made only of
                    ' zeros, such as 000, has nothing left and raises ParseException.
                    sDocNumber = sDocNumber.TrimStart("0"c)
                    If sDocNumber.Length = 0 Then
                        Throw New ParseException(m_lErrStartPos, m_lPos - m_lErrStartPos, Language.getTxt(1046) + " " + m_lPos.ToString)
                    End If
                End If
            End If

            If sCc = "WO" Then
                ' The whole WO number must parse as a Long, so a WO number containing letters is
                ' rejected here.
                If Not Long.TryParse(sDocNumber, lYr) Then
                    Throw New ParseException(m_lErrStartPos, m_lPos - m_lErrStartPos, "Invalid WO number. " + m_lPos.ToString)
                End If

                ' Numbers longer than four characters are read as a year followed by a serial.
                If sDocNumber.Length > 4 Then
                    sNwNum = sDocNumber.Substring(0, 2)
                    lYr = Long.Parse(sNwNum)
                    ' A leading pair other than 19 or 20 is treated as a two-digit year: above 70
                    ' it gets "19", otherwise "20". So 9912345 becomes 199912345, and 0312345
                    ' becomes 200312345.
                    If lYr <> 19 And lYr <> 20 Then
                        If lYr > 70 Then
                            sDocNumber = "19" + sDocNumber
                        Else
                            sDocNumber = "20" + sDocNumber
                        End If
                    End If

                    ' The first four characters are the year and the rest is the serial, so
                    ' 200312345 gives year 2003 and serial 12345.
                    sNwNum = sDocNumber.Substring(0, 4)
                    lYr = Long.Parse(sNwNum)
                    sNwNum = sDocNumber.Substring(4)

                    If Not Long.TryParse(sNwNum, lNum) Then
                        Throw New ParseException(m_lErrStartPos, m_lPos - m_lErrStartPos, "Invalid WO number. " + m_lPos.ToString)
                    End If

                    ' lNum.ToString drops any leading zeros of the serial, so the widths of both
                    ' forms come only from IsTools.ExtendString.
                    sYr = lYr.ToString
                    sNwYrNum = oTools.ExtendString(lNum.ToString, 5, "0", False)
                    sNwNum = oTools.ExtendString(lNum.ToString, 6, "0", False) '999999

                    'first pub // first 1999 : WO 79/..
                    If lYr <= 1999 Then
                        ' The year decides the shape of the result. Up to 1999 it is a two-digit
                        ' year plus the 5-width serial, and 2000 and 2001 use the full year plus
                        ' the 5-width serial. In 2002 serials above 51230 switch to the 6-width
                        ' form, and later years always use it. Year 1999 with serial 12345 gives
                        ' "99" followed by the 5-width form of 12345.
                        sDocNumber = sYr.Substring(2) + sNwYrNum
                        'first 2000- 2001 : WO 2000-2001
                    ElseIf lYr < 2002 Then
                        sDocNumber = sYr + sNwYrNum
                    ElseIf lYr = 2002 Then
                        If lNum <= 51230 Then
                            sDocNumber = sYr + sNwYrNum
                        Else
                            sDocNumber = sYr + sNwNum
                        End If
                    Else
                        sDocNumber = sYr + sNwNum
                    End If
                Else
                    ' Four characters or fewer are treated as a serial under year 2000, so 123
                    ' becomes "2000" followed by the 5-width form of 123.
                    sDocNumber = String.Format("2000{0}", oTools.ExtendString(sDocNumber, 5, "0", False))
                End If
            End If

            ' Writes into the same object it was given and returns it, so the caller's document is
            ' changed in place; cc and kd go back unchanged.
            oDoc.cc = sCc
            oDoc.docno = sDocNumber
            oDoc.kd = sKd

            Return oDoc
        End Function

        Private Function preparsedInput(sInput As String) As String
            ' Slashes, dots and tabs are removed everywhere. Inner spaces stay and are skipped by
            ' parseList, while Trim drops whitespace at both ends, including trailing line breaks.
            Return sInput.Replace("/", "").Replace(".", "").Replace(ChrW(9), "").Trim
        End Function

        ''' <summary>
        ''' Splits a trailing kind code off the number buffer and returns it, shortening sDocBuf in
        ''' place.
        ''' </summary>
        Private Function getKd(ByRef sDocBuf As String) As String
            Dim sNwDocBuf As String
            Dim lFirstCh As Int32
            Dim lSecondCh As Int32

            ' A buffer of two characters or fewer is taken as a bare number with no kind.
            If sDocBuf.Length <= 2 Then Return ""

            sNwDocBuf = sDocBuf.Substring(sDocBuf.Length - 2)
            lFirstCh = Asc(sNwDocBuf(0))
            lSecondCh = Asc(sNwDocBuf(1))

            ' A capital letter in the second-to-last place makes a two-character kind, so
            ' 1234567B1 gives B1 and RE46861E2 gives E2. Otherwise a capital last character gives
            ' a one-letter kind, so 4594506A gives A. A buffer ending in two digits gives no kind.
            If lFirstCh >= 65 And lFirstCh <= 90 Then
                getKd = sNwDocBuf
            Else
                If lSecondCh >= 65 And lSecondCh <= 90 Then
                    getKd = Chr(lSecondCh)
                Else
                    getKd = ""
                End If
            End If
            ' Removes as many characters as the kind has, so 1234567B1 leaves 1234567 and a number
            ' without a kind stays whole.
            sDocBuf = sDocBuf.Substring(0, sDocBuf.Length - getKd.Length)
        End Function

    End Class

End Namespace
