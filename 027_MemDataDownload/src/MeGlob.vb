''' <summary>
''' Process-wide maps from member id to family id and to document id.
''' </summary>
Public Class GlobalDeclarations
  Public MemFamIdLst As New Dictionary(Of Integer, Integer)
  Public MemDocIdLst As New Dictionary(Of Integer, Integer)
End Class
Module MeGlob
  Public Glob As New GlobalDeclarations
End Module
