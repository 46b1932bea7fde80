''' <summary>
''' Base of the downloaded values: the member the value belongs to and the part it holds.
''' </summary>
Public Class DownloadValue
  Public MemId As Long = 0
  Public Type As DownloadParameterType = DownloadParameterType.None
End Class
