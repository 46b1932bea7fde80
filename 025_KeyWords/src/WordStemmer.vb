' Maps a language code to a snowball-style stemmer and stems single words. Codes are lowercased
' before lookup, "us" shares the English stemmer, and any unknown code falls back to English. Each
' call creates a new stemmer instance.
Imports Iveonik.Stemmers

Public Class WordStemmer
  ''' <summary>
  ''' The private constructor allows only the shared members to be used.
  ''' </summary>
  Private Sub New()

  End Sub

  Public Shared Function GetStemmer(ByVal lng As String) As IStemmer
    Dim stemmer As IStemmer

    Select Case lng.ToLower
      Case "de" : stemmer = New GermanStemmer()
      Case "en" : stemmer = New EnglishStemmer
      Case "us" : stemmer = New EnglishStemmer
      Case "fr" : stemmer = New FrenchStemmer
      Case "es" : stemmer = New SpanishStemmer
      Case "it" : stemmer = New ItalianStemmer
      Case "cs" : stemmer = New CzechStemmer
      Case "nl" : stemmer = New DutchStemmer
      Case "fi" : stemmer = New FinnishStemmer
      Case "ro" : stemmer = New RomanianStemmer
      Case "ru" : stemmer = New RussianStemmer
      Case Else : stemmer = New EnglishStemmer
    End Select

    Return stemmer
  End Function

  Public Shared Function StemWord(ByVal word As String, ByVal lng As String) As String
    Dim stemmer As IStemmer
    ' A Nothing language makes lng.ToLower throw. The exception is caught here, and the word is
    ' stemmed with the English stemmer instead.
    Try
      stemmer = GetStemmer(lng)
    Catch ex As Exception
      stemmer = GetStemmer("en")
    End Try


    If stemmer Is Nothing Then Return word
    Return stemmer.Stem(word)
  End Function
End Class
