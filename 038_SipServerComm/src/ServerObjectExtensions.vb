''' <summary>
''' Lets a request number send itself, as in ServerObject.Type.InDocComment.GetServerResponse(xml).
''' Each call goes through the shared SimpleInterface.
''' </summary>
<System.Runtime.CompilerServices.Extension()>
Public Module ServerObjectExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetServerResponse(ByVal procNo As ServerObject.Type, ByVal inXML As String) As String
        Return SimpleInterface.GetServerResponse(procNo, inXML)
    End Function

    ''' <summary>
    ''' Overload for callers that need only the Boolean result. The reply text is collected in a
    ''' local variable and then dropped.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String) As Boolean
        Dim outResult As String = ""
        Return SimpleInterface.ExecuteProcess(procNo, inXML, outResult)
    End Function

    ''' <summary>
    ''' Passes the caller's variable ByRef, so whatever SimpleInterface.ExecuteProcess stores in
    ''' outResult reaches the caller.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String) As Boolean
        Return SimpleInterface.ExecuteProcess(procNo, inXML, outResult)
    End Function

End Module
