Imports IxsaLix.Data

Public Class RtfTests

    <Fact>
    Public Sub Document_BuildsRtfThatParsesBackIntoItsRuns()
        Dim doc As New RTF.Document
        Dim title As New RTF.Text("Brake disc", RTF.Color.Red, True)
        title.FontSize = 12
        doc.Elements.Add(title)
        doc.Elements.Add(New RTF.Text(Environment.NewLine & "Ä wheel"))
        Dim table As New RTF.Table
        table.Columns.Add(New RTF.Table.Column(2000))
        table.Columns.Add(New RTF.Table.Column(3000))
        Dim row As New RTF.Table.Row
        row.Cells.Add(New RTF.Table.Cell("EP1000000"))
        row.Cells.Add(New RTF.Table.Cell(New RTF.Text("granted", RTF.Color.Green)))
        table.Rows.Add(row)
        doc.Elements.Add(table)

        Dim rtfText As String = doc.RTF
        Assert.StartsWith("{\rtf1", rtfText)
        ' Red is the first colour after the empty default entry that opens the colour table.
        Assert.Contains("{\colortbl;\red255\green0\blue0;", rtfText)
        Assert.Contains("\red0\green128\blue0;", rtfText)
        Assert.Contains("\cellx2000", rtfText)
        ' \cellx gives each cell's right edge counted from the row start, so the second column
        ' ends at 2000 + 3000 = 5000.
        Assert.Contains("\cellx5000", rtfText)
        ' Ä is written as the hex escape of its Windows-1252 code.
        Assert.Contains("\'C4 wheel", rtfText)

        Dim file As String = Path.GetTempFileName()
        Try
            doc.Save(file)
            Dim back As New RTF.Document
            back.RTF = IO.File.ReadAllText(file)
            ' Only runs 0 and 1 are checked: the title and the text that follows it.
            Dim runs As List(Of RTF.Text) = back.Elements.Values.Cast(Of RTF.Text).ToList
            Assert.Equal("Brake disc", runs(0).Text)
            Assert.True(runs(0).Bold)
            Assert.Equal(12.0F, runs(0).FontSize)
            ' Colours are compared as ARGB values, so the parsed colour must equal pure red.
            Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb, runs(0).Color.sdColor.ToArgb)
            Assert.False(runs(1).Bold)
            ' EndsWith, because the second run may also carry the line break and the Ä before
            ' "wheel".
            Assert.EndsWith("wheel", runs(1).Text)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
