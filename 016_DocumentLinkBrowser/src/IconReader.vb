''' <summary>
''' Reads the icon that the system associates with a file.
''' </summary>
Public Class IconReader

    Public Enum IconSize
        Large = 0
        Small = 1
    End Enum

    ''' <summary> The file's associated icon, 16x16 for Small; throws for a file that does not
    ''' exist. linkOverlay adds no overlay here. </summary>
    Public Shared Function GetFileIcon(ByVal name As String, ByVal size As IconSize, ByVal linkOverlay As Boolean) As Icon
        Dim ico As Icon = Icon.ExtractAssociatedIcon(name)
        If size = IconSize.Small Then Return New Icon(ico, 16, 16)
        Return ico
    End Function

End Class
