Namespace Controls
    ''' <summary>
    ''' Display information of one SipList column. Index is the key in SipList.ColValues and also
    ''' the name of the header and of each row's cell control.
    ''' </summary>
    Public Class SipColumnInfo
        Public Index As Long = 0
        Public Text As String = ""
        Public Width As Integer = 100
        Public MinWidth As Integer = 20
        Public Resizable As Boolean = True
        Public DynamicResize As Boolean = False
    End Class

    ''' <summary>
    ''' Information of one SipList row, kept in SipList.RowValues whether or not the row is shown.
    ''' </summary>
    Public Class SipRowInfo
        Public Height As Integer = 70
        Public Selected As Boolean = False
    End Class
End Namespace
