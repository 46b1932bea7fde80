Imports SipTextSearch
Imports BELTETO.UO
Imports BELTETO.TextFormatting

''' <summary>
''' A search term of a synonym group, highlighted in the group's style: a wildcard expression such
''' as "valve*", or with isRegex a regular expression. A synonym joins the group it is created
''' with.
''' </summary>
Public Class Synonym
    Implements ISearchExpr, IUserObject, IASObject

    Protected m_group As SynonymGroup
    Protected m_expression As String
    Protected m_isRegex As Boolean
    Protected m_priority As Integer = SynonymTemplate.Priority
    Protected m_markWholeWord As Boolean = SynonymTemplate.MarkWholeWord
    Protected m_visible As Boolean = True

    Public Event PropertyChanged() Implements IUserObject.PropertyChanged

    Public Sub New(ByVal parent As SynonymGroup, ByVal expression As String, ByVal isRegex As Boolean)
        m_expression = expression
        m_isRegex = isRegex
        If parent IsNot Nothing Then
            parent.AddItem(Me)
        End If
    End Sub

    Public ReadOnly Property Group() As SynonymGroup
        Get
            Return m_group
        End Get
    End Property

    Friend Sub SetGroup(ByVal group As SynonymGroup)
        m_group = group
    End Sub

    Public Property Expression() As String Implements ISearchExpr.Expression
        Get
            Return m_expression
        End Get
        Set(ByVal value As String)
            If value = m_expression Then
                Return
            End If
            m_expression = value
            OnChanged()
        End Set
    End Property

    Public ReadOnly Property IsRegex() As Boolean
        Get
            Return m_isRegex
        End Get
    End Property

    ''' <summary>
    ''' Where hits overlap, the synonym with the higher priority is shown.
    ''' </summary>
    Public Property Priority() As Integer
        Get
            Return m_priority
        End Get
        Set(ByVal value As Integer)
            If value = m_priority Then
                Return
            End If
            m_priority = value
            OnChanged()
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return m_visible
        End Get
        Set(ByVal value As Boolean)
            If value = m_visible Then
                Return
            End If
            m_visible = value
            OnChanged()
        End Set
    End Property

    Public ReadOnly Property MarkWholeWord() As Boolean Implements ISearchExpr.MarkWholeWord
        Get
            Return m_markWholeWord
        End Get
    End Property

    Public ReadOnly Property CaseSensitive() As Boolean Implements ISearchExpr.CaseSensitive
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The style of the group.
    ''' </summary>
    Public Overridable Property Style() As FormatStyle
        Get
            If m_group Is Nothing Then
                Return Nothing
            End If
            Return m_group.Style
        End Get
        Set(ByVal value As FormatStyle)
            m_group.Style = value
        End Set
    End Property

    Public Overridable ReadOnly Property IsFromSearch() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Sub OnChanged()
        RaiseEvent PropertyChanged()
        If m_group IsNot Nothing AndAlso m_group.Schema IsNot Nothing Then
            m_group.Schema.OnSynonymExpressionChanged(Me)
        End If
    End Sub

    Public Function GetDisplayName() As String Implements IUserObject.GetDisplayName
        Return m_expression
    End Function

    ''' <summary>
    ''' A synonym is edited in the dialog of its group.
    ''' </summary>
    Public Function ShowDialog(ByVal showModal As Boolean) As DialogResult Implements IUserObject.ShowDialog
        If m_group Is Nothing Then
            Return DialogResult.None
        End If
        Return m_group.ShowDialog(showModal)
    End Function

    ''' <summary>
    ''' Attributes "expression", "priority" and "visible"; values written by the store are set
    ''' through the properties, so the change is passed on.
    ''' </summary>
    Public Sub GetAttributes(ByVal store As IAttributeStore) Implements IASObject.GetAttributes
        Dim expression As String = m_expression
        Dim priority As Integer = m_priority
        Dim visible As Boolean = m_visible
        store.SetAttribute("expression", expression)
        store.SetAttribute("priority", priority)
        store.SetAttribute("visible", visible)
        Me.Expression = expression
        Me.Priority = priority
        Me.Visible = visible
    End Sub
End Class
