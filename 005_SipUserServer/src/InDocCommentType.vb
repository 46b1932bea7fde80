Partial Public Class InDocComment

    ' the change types kept in InCmtChange, as RebuildTabIMIndex reads them (1 = network comments in InCmt)
    Public Enum InDocCommentType
        NetCmt = 1
    End Enum

End Class
