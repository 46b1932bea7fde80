''' <summary>
''' Patent holds a patent's four text sections (title, abstract, claim, description), each paired
''' with its own language string. PatentScore turns a section number into a weight through GetScore,
''' which TextProfileCreator uses to weight the words counted from each text.
''' </summary>
Public Class Patent

    Public Title As String
    Public [Abstract] As String
    Public Claim As String
    Public Description As String

    Public TitleLng As String
    Public AbstractLng As String
    Public ClaimLng As String
    Public DescrLng As String

End Class

Public Class PatentScore

    ''' <summary>
    ''' These shared weights are mutable and are read by GetScore on every call, so changing one
    ''' affects all later scoring; the Default properties are separate and nothing here copies them
    ''' into these fields.
    ''' </summary>
    Public Shared scoreTitle As Integer = 25
    Public Shared scoreAbstract As Integer = 8
    Public Shared scoreClaim As Integer = 7
    Public Shared scoreDescription As Integer = 5

    Public Shared ReadOnly Property DefaultScoreTitle() As Integer
        Get
            Return 32
        End Get
    End Property

    Public Shared ReadOnly Property DefaultScoreAbstract() As Integer
        Get
            Return 8
        End Get
    End Property

    Public Shared ReadOnly Property DefaultScoreClaim() As Integer
        Get
            Return 7
        End Get
    End Property

    Public Shared ReadOnly Property DefaultScoreDescription() As Integer
        Get
            Return 5
        End Get
    End Property

    ''' <summary>
    ''' Section 0 always weighs 1, and sections 1 to 4 read the shared fields. For example,
    ''' GetScore(2) returns scoreAbstract, which is 8 unless changed. Any other number throws
    ''' ArgumentException with an empty message.
    ''' </summary>
    Public Shared Function [GetScore]([nr] As Integer) As Integer
        Select Case nr
            Case 0
                Return 1
            Case 1
                Return scoreTitle
            Case 2
                Return scoreAbstract
            Case 3
                Return scoreClaim
            Case 4
                Return scoreDescription
            Case Else
                Throw New ArgumentException("")
        End Select
    End Function
End Class
