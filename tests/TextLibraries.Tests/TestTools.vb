<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared helpers: a control of a form by its name, and a search term.
''' </summary>
Friend Module TestTools

    Friend Function Find(ByVal parent As Control, ByVal name As String) As Control
        ' The search also looks inside nested containers. Index 0 throws when no control has the
        ' name, which fails the test; if several match, the first one found is used.
        Return parent.Controls.Find(name, True)(0)
    End Function

    Friend Function Texts(ByVal list As ListView) As String()
        ' The item texts are returned in the list's display order.
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>
    ''' A minimal ISearchExpr: the expression is fixed, matching is always case-insensitive, and
    ''' whole-word marking is chosen by the caller.
    ''' </summary>
    Friend Class Term
        Implements SipTextSearch.ISearchExpr

        Private ReadOnly m_expression As String
        Private ReadOnly m_wholeWord As Boolean

        Public Sub New(ByVal expression As String, ByVal wholeWord As Boolean)
            m_expression = expression
            m_wholeWord = wholeWord
        End Sub

        Public ReadOnly Property Expression As String Implements SipTextSearch.ISearchExpr.Expression
            Get
                Return m_expression
            End Get
        End Property

        Public ReadOnly Property CaseSensitive As Boolean Implements SipTextSearch.ISearchExpr.CaseSensitive
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property MarkWholeWord As Boolean Implements SipTextSearch.ISearchExpr.MarkWholeWord
            Get
                Return m_wholeWord
            End Get
        End Property
    End Class
End Module
