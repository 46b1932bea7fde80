Imports QualeVo.Common

''' <summary>
''' Cases for faults mended in 036's common files.
''' </summary>
Public Class CommonMendTests

    <Fact>
    Public Sub KindExtensionKeepsOnlyTheKindsTheCountryRulesAllowOnce()
        ' A seven-digit EP number: A0 (numbers under six digits) and C8/C9 are filtered out, and
        ' every kind left comes once, so the first candidate is A1.
        Dim kinds As List(Of String) = New PatListParser(PatListParser.eOpMode.KD_EXTEND).parseList("EP 1000001").Select(Function(d) d.kd).ToList()
        Assert.Equal({"A1", "A2", "A3", "A4", "A8", "A9", "B1", "B2", "B8", "B9", "B3"}, kinds)
    End Sub

    <Fact>
    Public Sub MoveFirstGoesBackToTheFirstRow()
        Dim x As New myXml
        x.AddTable("Docs")
        x.AddAttribute("cc")
        x.AddNew()
        x.SetValue("cc", "EP")
        x.AddNew()
        x.SetValue("cc", "US")
        x.MoveFirst()
        Assert.False(x.isEOF())
        Assert.Equal("EP", x.GetValue("cc"))
    End Sub

End Class
