Imports IxsaLix.Tools

Public Class ToolsTests

    <Fact>
    Public Sub Text_SplitsAndFindsWords()
        ' Empty fields between separators are kept, but the empty tail after the last "; " is not.
        Assert.Equal({"EP1", "", "US2"}, Text.Split("; ", "EP1; ; US2; "))
        Assert.Empty(Text.Split(";", ""))
        Dim claim As String = "A brake disc with a hub."
        ' Index 9 falls inside "disc". Index 7 is the space before it, and no word is found there.
        Assert.Equal("disc", Text.GetWordFromPosition(claim, 9))
        Assert.Equal("with", Text.GetNextWord(claim, 9))
        Assert.Equal("", Text.GetWordFromPosition(claim, 7))
        ' The count is case-sensitive: the leading "A " is not counted, only the "a " before
        ' "hub".
        Assert.Equal(1, Text.GetOccurenceCount(claim, "a "))
        ' The non-numeric entry becomes 0 instead of being dropped, so positions are kept.
        Assert.Equal({5, 0, 7}, Text.IdListToLongArray("5,x,7", ","))
    End Sub

    <Fact>
    Public Sub Text_WrapsAtWordsWithinTheWidth()
        Using font As New Font(FontFamily.GenericSansSerif, 10)
            Dim longText As String = "a method for producing a brake disc with a ventilated hub"
            ' The width fits only the first four words, so the whole text must break into several
            ' lines.
            Dim width As Integer = Text.GetTextSize("a method for producing", font).Width
            Dim lines As String() = Text.WrapText(longText, font, width).Split({Environment.NewLine}, StringSplitOptions.None)
            Assert.True(lines.Length > 1)
            ' Joined without separators, the lines give the text back, so wrapping only inserts
            ' line breaks and keeps every space.
            Assert.Equal(longText, String.Join("", lines))
            For Each line As String In lines
                Assert.True(Text.GetTextSize(line, font).Width <= width, "too wide: " & line)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Sorter_SortsTheListInPlace()
        Dim docs As String() = {"US2000000", "DE3000000", "EP1000000"}
        Text.Sorter.SortStringList(docs)
        Assert.Equal({"DE3000000", "EP1000000", "US2000000"}, docs)
    End Sub

    <Fact>
    Public Sub Thread_TimedLockTellsWhetherItGotTheMutex()
        Dim m As New System.Threading.Mutex(True)
        Dim gotIt As Boolean = True
        ' This thread owns the mutex from creation, so the other thread's 100 ms attempt must
        ' fail. gotIt starts True, so a False can only come from that call.
        Dim other As New System.Threading.Thread(Sub() gotIt = IxsaLix.Threading.Thread.LockThread(m, 100))
        other.Start()
        other.Join()
        Assert.False(gotIt)
        m.ReleaseMutex()
        Assert.True(IxsaLix.Threading.Thread.LockThread(m, 100))
        IxsaLix.Threading.Thread.ReleaseThread(m)
    End Sub

End Class
