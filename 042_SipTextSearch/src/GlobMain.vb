Module GlobMain
    Public Glob As New GlobalDeclarations
End Module

Public Class GlobalDeclarations
    Private mIsSipQParserInstalled As Boolean?

    ''' <summary>
    ''' True when the SipQueryParser COM component can be created; checked once per process.
    ''' </summary>
    Public ReadOnly Property IsSipQParserInstalled() As Boolean
        Get
            If Not mIsSipQParserInstalled.HasValue Then
                Dim lObj As Object = Nothing
                mIsSipQParserInstalled = SipQueryParser.TryCreateObject(lObj)
            End If
            Return mIsSipQParserInstalled.Value
        End Get
    End Property
End Class
