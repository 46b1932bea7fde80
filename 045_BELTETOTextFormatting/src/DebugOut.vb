''' <summary>
''' Writes debug messages.
''' </summary>
''' <remarks></remarks>
Public Class DebugOut
  Public Shared Sub Writeline(ByVal text As String)
    System.Diagnostics.Debug.WriteLine(text)
  End Sub
End Class
