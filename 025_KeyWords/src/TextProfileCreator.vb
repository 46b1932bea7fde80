''' <summary>
''' Texts are queued with their language and section type, and nothing is counted until
''' GetTextprofile runs. That call feeds every queued text, in insertion order, through a new
''' WordCounter. The counter's language is switched per text, and each text is weighted by
''' PatentScore.GetScore of its type.
''' </summary>
Public Class TextProfileCreator
    Implements IKeyWordSetList

    Public Sub New()

    End Sub

    Private m_textList As List(Of Texts) = New List(Of Texts)

    Public Function GetTextprofile(ByVal showAnonWords As Boolean,
                                   ByVal showSynonyms As Boolean,
                                   ByVal showSynGroups As Boolean) As Textprofile Implements IKeyWordSetList.GetTextprofile
        ' A new counter is made on each call, so repeated calls rebuild the profile from the
        ' retained texts instead of adding to earlier counts.
        Dim wc As WordCounter = New WordCounter()
        wc.ShowAnonymousWords = showAnonWords
        wc.ShowSynonyms = showSynonyms
        wc.ShowSynonymGroups = showSynGroups

        For Each texts As Texts In m_textList
            wc.Lng = texts.lng
            wc.ProcessText(texts.text, texts.Score)
        Next

        Return wc.GetTextProfile(True, False)
    End Function


    ''' <summary>
    ''' The type is not checked here. A value outside 0 to 4 only fails later, when Score throws
    ''' ArgumentException during GetTextprofile.
    ''' </summary>
    Public Sub ProcessText(ByVal lng As String, ByVal text As String, ByVal textTyp As Integer)
        Dim t As Texts = New Texts()
        t.lng = lng
        t.text = text
        t.texttyp = textTyp
        m_textList.Add(t)
    End Sub

    Private Class Texts
        Public lng As String
        Public text As String
        Public texttyp As Integer

        Public ReadOnly Property Score() As Integer
            Get
                Return PatentScore.GetScore(texttyp)
            End Get
        End Property

    End Class

End Class
