Imports IxsaLix.Data.XML
Imports DocDataDownload

''' <summary>
''' 025: the keyword dialog as 037 opens it (KeyWords.Itf.SetText, then ShowDialog), the stemmers
''' of each language it picks, the full texts of documents through 015's FullTextLoader, and the
''' error paths: no text, an unknown language, no language.
''' </summary>
Public Class KeyWordsTests

    ''' <summary>The words the shared keyword dialog lists, with their counts and scores.</summary>
    Private Shared Function Listed() As WordControl
        Dim dlg As WordCountDialog = Application.OpenForms.OfType(Of WordCountDialog)().Single()
        Return CType(dlg.Controls.Find("wordControl", True)(0), WordControl)
    End Function

    <Fact>
    Public Sub DialogListsTheStemsOfTheDocumentsTexts()
        ' As 037's ShowKeyWords: the four sections, no language.
        Itf.SetText("Valve for pumps", "A valve which connects two pumps.", "Valves connected to the pump housing.", "")
        Itf.ShowDialog()
        Assert.True(Itf.Visible)

        Dim wc As WordControl = Listed()
        Dim words As List(Of String) = wc.getWordLst
        ' valve/valves and pump/pumps/pump count as one word each (first form seen); connects
        ' and connected as one; "which" is a stop word and "two", "for", "the" are too short.
        ' Listed by score, then count, then word.
        Assert.Equal({"pumps", "Valve", "connects", "housing"}, words.ToArray())
        Assert.Equal({3L, 3L, 2L, 1L}, wc.getWordCount.ToArray())
        ' Title 25, abstract 8, claims 7 for each hit.
        Assert.Equal({25L + 8 + 7, 25L + 8 + 7, 8L + 7, 7L}, wc.getWordScore.ToArray())

        ' A new text refreshes the open dialog in place.
        Itf.SetText("Ventile und Ventil", "de")
        Assert.Equal({"Ventile"}, Listed().getWordLst.ToArray())
        Assert.Equal({2L}, Listed().getWordCount.ToArray())
        Itf.HideDialog()
        Assert.False(Itf.Visible)
    End Sub

    ''' <summary>Each language code picks its stemmer; "us" and unknown codes take the English one.</summary>
    <Theory>
    <InlineData("en", "connections", "connected", "connect")>
    <InlineData("us", "valves", "valve", "valv")>
    <InlineData("de", "Pumpen", "pumpe", "pump")>
    <InlineData("fr", "soupapes", "soupape", "soupap")>
    <InlineData("es", "válvulas", "válvula", "valvul")>
    <InlineData("it", "valvole", "valvola", "valvol")>
    <InlineData("cs", "čerpadla", "čerpadlo", "čerpadl")>
    <InlineData("nl", "pompen", "pomp", "pomp")>
    <InlineData("fi", "taloissa", "talo", "talo")>
    <InlineData("ro", "pompele", "pompă", "pomp")>
    <InlineData("ru", "насосы", "насос", "насос")>
    <InlineData("xx", "connecting", "connects", "connect")>
    Public Sub WordsOfOneStemAreCountedAsOne(ByVal lng As String, ByVal word1 As String, ByVal word2 As String, ByVal stem As String)
        Assert.Equal(stem, WordStemmer.StemWord(word1.ToLower(), lng))
        Assert.Equal(stem, WordStemmer.StemWord(word2.ToLower(), lng))

        Dim creator As New TextProfileCreator
        creator.ProcessText(lng, word1 & " " & word2, 0)
        Dim top As Word() = creator.GetTextprofile(True, False, False).GetTop()
        Assert.Equal(word1, top.Single().Word)
        Assert.Equal(2, top.Single().WordCount)
    End Sub

    ''' <summary>
    ''' The full texts of two documents downloaded through 015's FullTextLoader (the server's
    ''' reply stands in an intern server object) give the top words of both, each section in its
    ''' own language.
    ''' </summary>
    <Fact>
    Public Sub FullTextLoaderFeedsTheWordsOfSeveralDocuments()
        InternServer.Register(Function(p, req)
                                  Dim x As New Manager
                                  AddTable(x, "Title", "title", {"501", "Pumpe mit Ventilen", "de"}, {"502", "Valve", "en"})
                                  AddTable(x, "Abstract", "abst", {"501", "Die Pumpen", "de"})
                                  AddTable(x, "Claims", "clm", {"502", "Valves and pumps", "en"})
                                  AddTable(x, "Description", "dsc")
                                  Return x.Source
                              End Function, SipServerComm.ServerObject.Type.C_DATADOWNLOAD)
        Dim loader As New FullTextLoader({501, 502}, New IxsaLix.Types.User(7, "tester"), "en")
        loader.Download()

        Dim top As Word() = Itf.GetWordLst({501, 502}, loader)
        ' "Pumpe" (de) and "pumps" (en) stem alike, so they are one word.
        Assert.Equal({"Pumpe", "Valve", "Ventilen"}, top.Select(Function(w) w.Word).ToArray())
        Assert.Equal({3, 2, 1}, top.Select(Function(w) w.WordCount).ToArray())
        Assert.Equal({25 + 8 + 7, 25 + 7, 25}, top.Select(Function(w) w.Score).ToArray())

        ' A document the loader was not given has no text.
        Assert.Empty(Itf.GetWordLst({999}, loader))
    End Sub

    ''' <summary>
    ''' No text lists no word; an unknown language code has no stop words and the English stemmer;
    ''' a text without language cannot be counted and no dialog is shown.
    ''' </summary>
    <Fact>
    Public Sub EmptyTextUnknownAndMissingLanguage()
        Itf.SetText("", "en")
        Itf.ShowDialog()
        Assert.Empty(Listed().getWordLst)

        Itf.SetText("which valves which valve", "xx")
        Assert.Equal({"valves", "which"}, Listed().getWordLst.ToArray())

        ' The open dialog is refreshed at once, so SetText throws; ShowDialog reports the error and
        ' shows no dialog.
        Dim ex = Assert.Throws(Of InvalidOperationException)(Sub() Itf.SetText("valves", Nothing))
        Assert.Equal("Language was not set.", ex.Message)
        Itf.ShowDialog()
        Assert.Empty(Application.OpenForms.OfType(Of WordCountDialog)())
        Assert.False(Itf.Visible)
    End Sub

    ''' <summary>
    ''' Merging contained stems: "valv" feeds "valve" and "valves", and "valve" feeds "valves";
    ''' the entry of "valv" keeps its own count of its form.
    ''' </summary>
    <Fact>
    Public Sub MergedStemsKeepTheCountsOfTheShorterOne()
        Dim tmp As New TempTextprofile
        For Each w As String In {"valv", "valve", "valves"}
            tmp.CountWord(w, w, 1)
        Next
        tmp.MergeWords()
        Dim valv As Word = tmp.GetWords()(0)
        Assert.Equal("valv", valv.Word)
        Assert.Equal(1, valv.WordCount)
        Assert.Equal(1, valv.GetVersions().Single().Count)
    End Sub

    ''' <summary>A full-text reply table: a row of docId, text and orgLg for each document.</summary>
    Private Shared Sub AddTable(ByVal x As Manager, ByVal table As String, ByVal field As String, ByVal ParamArray rows As String()())
        x.AddTable(table)
        For Each f As String In {"docId", field, "orgLg"}
            x.AddField(f)
        Next
        For Each row As String() In rows
            x.AddNew()
            x.ValStr("docId") = row(0)
            x.ValStr(field) = row(1)
            x.ValStr("orgLg") = row(2)
        Next
    End Sub
End Class
