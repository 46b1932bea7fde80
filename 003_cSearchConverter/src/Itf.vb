''' <summary>
''' Entry point. Init must run first: it turns a path starting with a backslash into a relative one,
''' so "\db" becomes ".\db", and creates the shared converter. Without it, ConvertSearch throws
''' SipNotInitializedException.
''' </summary>
Public Class Itf
    Dim initDone As Boolean = False

    Public Sub Init(ByVal inCSearchPath As String)
        initDone = True
        If inCSearchPath.StartsWith("\") Then inCSearchPath = "." & inCSearchPath

        cSearchConverterGlob.srchConv = New SearchConvereter(inCSearchPath)
    End Sub

    Public Function ConvertSearch(ByVal inSearchId As Long) As IxsaLix.Types.Search.Object
        If initDone = False Then Throw New IxsaLix.Exceptions.SipNotInitializedException

        Return cSearchConverterGlob.srchConv.ConvertSearch(inSearchId)
    End Function

End Class
