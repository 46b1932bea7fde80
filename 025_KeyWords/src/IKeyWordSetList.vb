' Contract for building a Textprofile, with flags that choose whether anonymous words, synonyms
' and synonym groups appear.
Imports DocDataDownload.DocDataDef
Imports BELTETO.TextHighlighting
Imports Iveonik.Stemmers

Public Interface IKeyWordSetList
	Function GetTextprofile(ByVal showAnonWords As Boolean, ByVal showSynonyms As Boolean, ByVal showSynGroups As Boolean) As Textprofile
End Interface
