''' <summary>
''' CommentValue is a DownloadValue that carries a comment with its author's id, name, e-mail
''' address and modification time. The two enums give each parameter's load status and its type as
''' bit flags, and the composite types combine single bits that lie below MaxValue.
''' </summary>
Public Class CommentValue
  Inherits DownloadValue
  Public Comment As String
  Public UsrId As Long
  Public UsrName As String
  Public EMail As String
  Public LMod As Date

End Class

Public Enum DownloadParameterStatus
  None = 0
  ToLoad = 1
  Loading = 2
  Ready = 4
End Enum

Public Enum DownloadParameterType
  None = 0
  Image = 1
  Title = 2
  Abstract = 4
  Claims = 8
  Description = 16
  Applicant = 32
  Inventor = 64
  IPC = 128
  Family = 256
  Biblio = 512
  Comment = 1024
  Segment = 2048
  DocCmtStat = 4096
  AddFldVal = 8192
  FullTextLG = 16384
  ''' <summary>
  ''' This is 30, the sum of Title, Abstract, Claims and Description, so it requests all four text
  ''' parts together.
  ''' </summary>
  FullText = 2 + 4 + 8 + 16
  CompleteNoImage = FullText + Applicant + Inventor + IPC + Family + Biblio + Comment + Segment + DocCmtStat
  Complete = CompleteNoImage + Image
  MaxValue = 32768
End Enum
