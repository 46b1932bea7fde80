''' <summary>
''' The names of text options that callers read by their enum name (ValStr(OptStr.X.ToString)).
''' </summary>
Partial Public Class ServerOptions

    Public Enum OptStr
        ''' <summary>The legal-status link; {LG} and {memid} stand for the language and the member.</summary>
        G_Lnk_LegStatInfo
    End Enum

End Class
