''' <summary>
''' One hit of a search expression: Start and Length are offsets into the searched text.
''' </summary>
Public Class Match
    Private mExpression As ISearchExpr
    Private mText As String
    Private mStart As Integer
    Private mLength As Integer

    Public Sub New(ByVal inExp As ISearchExpr, ByVal inText As String, ByVal inStart As Integer, ByVal inLength As Integer)
        mExpression = inExp
        mText = inText
        mStart = inStart
        mLength = inLength
    End Sub

    Public ReadOnly Property Expression() As ISearchExpr
        Get
            Return mExpression
        End Get
    End Property
    Public ReadOnly Property Start() As Integer
        Get
            Return mStart
        End Get
    End Property
    Public ReadOnly Property Length() As Integer
        Get
            Return mLength
        End Get
    End Property
End Class
