' Holds one search term together with case-sensitivity and whole-word flags, and hands them to the
' search library through ISearchExpr. GetSearchExpr builds the one-element array form with
' whole-word marking turned on.
Imports SipTextSearch

Public Class SearchExpression
  Implements ISearchExpr

  Public Shared Function GetSearchExpr(ByVal expression As String, Optional ByVal caseSensitive As Boolean = False) As ISearchExpr()
    ' The upper bound is 0, so the array holds exactly one element.
    Dim ret(0) As ISearchExpr
    Dim newExpr As New SearchExpression
    newExpr.Expression = expression
    ' Whole-word marking is always on here, whatever the caller wants; only case sensitivity can
    ' be chosen.
    newExpr.MarkWholeWord = True
    newExpr.CaseSensitive = caseSensitive
    ret(0) = newExpr
    Return ret
  End Function

  Protected m_Expression As String
  Protected m_markWholeWord As Boolean
  Protected m_caseSensitive As Boolean

  Public Property Expression() As String
    Get
      Return Me.m_Expression
    End Get
    Set(ByVal Value As String)
      Me.m_Expression = Value
    End Set
  End Property
  Public Property CaseSensitive() As Boolean
    Get
      Return m_caseSensitive
    End Get
    Set(ByVal value As Boolean)
      m_caseSensitive = value
    End Set
  End Property

  Public Property MarkWholeWord() As Boolean
    Get
      Return Me.m_markWholeWord
    End Get
    Set(ByVal Value As Boolean)
      Me.m_markWholeWord = Value
    End Set
  End Property

  ''' <summary>
  ''' The interface sees these values as read-only; only code that holds the SearchExpression type
  ''' can change them through the public setters.
  ''' </summary>
  Private ReadOnly Property ISearchExpr_CaseSensitive() As Boolean Implements ISearchExpr.CaseSensitive
    Get
      Return m_caseSensitive
    End Get
  End Property

  Private ReadOnly Property ISearchExpr_Expression() As String Implements ISearchExpr.Expression
    Get
      Return m_Expression
    End Get
  End Property

  Private ReadOnly Property ISearchExpr_MarkWholeWord() As Boolean Implements ISearchExpr.MarkWholeWord
    Get
      Return m_markWholeWord
    End Get
  End Property
End Class
