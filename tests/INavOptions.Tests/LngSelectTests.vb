Imports LngSelect

''' <summary>
''' The language database that ships with 026 (Lng.db beside the program, found through Paths.ini),
''' read in the language of the options (EN in the shipped Options.db).
''' </summary>
Public Class LngSelectTests

    <Fact>
    Public Sub LocalisedStringAndCaptionComeFromTheLanguageDatabase()
        Dim itf As New Itf()
        Assert.Equal(InavLanguage.EN, itf.Language)
        Assert.Equal("Cancel", itf.GetTxt(24))

        Dim button As New LocalisedControls.Button()
        button.LngId = 24
        button.Text = "typed over"
        Assert.Equal("Cancel", button.Text)
    End Sub

    <Fact>
    Public Sub UnknownWordAndMissingLanguageDatabaseGiveEmptyText()
        Assert.Equal("", LocalisationDb.GetLng(987654321L))

        Dim lngList As New LanguageListSimple()
        lngList.Load("no-such-lng.db", "DE")
        Assert.Equal("", lngList.GetLng(24L))
    End Sub

End Class
