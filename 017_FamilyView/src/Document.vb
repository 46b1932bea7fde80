''' -------------------------------------------------------------------
''' <summary>
''' Class represents the document
''' </summary>
''' <remarks></remarks>
''' -------------------------------------------------------------------
Public Class Document
    ''' <summary>
    ''' DocId, CC, DocNo and Kd are set only in the constructor and cannot change afterwards;
    ''' filtering by kind and country code relies on CC and Kd.
    ''' </summary>
    Private mDocId As Int64
    ''' <summary>
    ''' Both title lists start empty, but the setters accept any list, including Nothing.
    ''' </summary>
    Private mTitle As New List(Of String)
    Private mShortTitle As New List(Of String)
    ''' <summary>
    ''' Starts False. It is independent of mIsVisible, so a hidden document can still be marked
    ''' selected.
    ''' </summary>
    Private mIsSelected As Boolean
    Private mCc As String
    Private mDocNo As String
    Private mKd As String
    ''' <summary>
    ''' Dates never set stay at Date.MinValue.
    ''' </summary>
    Private mFiled As Date
    Private mPubdat As Date
    ''' <summary>
    ''' Held as a String, unlike the filing and publication values, which are Dates, so no date
    ''' parsing or conversion happens here.
    ''' </summary>
    Private mGrntd As String
    ''' <summary>
    ''' Zero until assigned. It is stored as given, with no range check.
    ''' </summary>
    Private mRs As Integer
    ''' <summary>
    ''' Nothing until assigned, so callers reading Text should allow for Nothing.
    ''' </summary>
    Private mText As String

    ''' <summary>
    ''' Selection, position and size values are stored as given; this class does no range checking.
    ''' </summary>
    Private mSelX As Integer
    Private mSelY As Integer
    Private mYPos As Integer
    Private mXPos As Integer
    Private mHeight As Integer
    Private mWidth As Integer
    ''' <summary>
    ''' Documents start visible. CountTotal and AllSelected in Family skip hidden ones.
    ''' </summary>
    Private mIsVisible As Boolean = True
    ''' <summary>
    ''' Starts False. Nothing in this class ties it to selection or visibility.
    ''' </summary>
    Private mShowToolTip As Boolean

    Public ReadOnly Property DocId As Int64
        Get
            Return mDocId
        End Get
    End Property

    Public ReadOnly Property CC As String
        Get
            Return mCc
        End Get
    End Property

    Public ReadOnly Property DocNo As String
        Get
            Return mDocNo
        End Get
    End Property

    Public ReadOnly Property Kd As String
        Get
            Return mKd
        End Get
    End Property

    ''' <summary>
    ''' Stored as a Date, so an unset publication reads as Date.MinValue rather than Nothing.
    ''' </summary>
    Public Property Published As Date
        Get
            Return mPubdat
        End Get
        Set(ByVal value As Date)
            mPubdat = value
        End Set
    End Property

    Public Property Granted As String
        Get
            Return mGrntd
        End Get
        Set(ByVal value As String)
            mGrntd = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list object itself, so a caller that adds or removes items
    ''' changes this document's titles directly.
    ''' </summary>
    Public Property Title As List(Of String)
        Get
            Return mTitle
        End Get
        Set(ByVal value As List(Of String))
            mTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Held apart from Title. Changing one list leaves the other untouched unless the same list
    ''' object was assigned to both.
    ''' </summary>
    Public Property ShortTitle As List(Of String)
        Get
            Return mShortTitle
        End Get
        Set(ByVal value As List(Of String))
            mShortTitle = value
        End Set
    End Property

    Public Property Filed As Date
        Get
            Return mFiled
        End Get
        Set(ByVal value As Date)
            mFiled = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this flag does not affect IsVisible, and neither flag is checked against the other.
    ''' </summary>
    Public Property IsSelected As Boolean
        Get
            Return mIsSelected
        End Get
        Set(ByVal value As Boolean)
            mIsSelected = value
        End Set
    End Property

    ''' <summary>
    ''' The selection values are kept apart from XPos and YPos, and this class keeps no relation
    ''' between the two pairs.
    ''' </summary>
    Public Property SelectionXValue As Integer
        Get
            Return mSelX
        End Get
        Set(ByVal value As Integer)
            mSelX = value
        End Set
    End Property

    Public Property SelectionYValue As Integer
        Get
            Return mSelY
        End Get
        Set(ByVal value As Integer)
            mSelY = value
        End Set
    End Property

    Public Property XPos As Integer
        Get
            Return mXPos
        End Get
        Set(ByVal value As Integer)
            mXPos = value
        End Set
    End Property

    Public Property YPos As Integer
        Get
            Return mYPos
        End Get
        Set(ByVal value As Integer)
            mYPos = value
        End Set
    End Property

    ''' <summary>
    ''' Height and Width are plain stored integers. They are not derived from the position values or
    ''' checked against them.
    ''' </summary>
    Public Property Height As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal value As Integer)
            mHeight = value
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal value As Integer)
            mWidth = value
        End Set
    End Property

    Public Property ShowToolTip As Boolean
        Get
            Return mShowToolTip
        End Get
        Set(ByVal value As Boolean)
            mShowToolTip = value
        End Set
    End Property

    Public Property IsVisible As Boolean
        Get
            Return mIsVisible
        End Get
        Set(ByVal value As Boolean)
            mIsVisible = value
        End Set
    End Property
    ''' <summary>
    ''' Returns whatever integer was last assigned, or zero if it was never set.
    ''' </summary>
    Public Property Rs As Integer
        Get
            Return mRs
        End Get
        Set(ByVal value As Integer)
            mRs = value
        End Set
    End Property

    ''' <summary>
    ''' Free text that is replaced wholesale on each assignment, with no trimming or length limit.
    ''' </summary>
    Public Property Text As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the four identifying values exactly as passed, with no check for Nothing or empty
    ''' strings. Every other member keeps its default until a setter runs: empty title lists,
    ''' Date.MinValue dates, zero integers, Nothing strings and False flags, except visibility.
    ''' </summary>
    Public Sub New(ByVal docId As Int64, ByVal cc As String, ByVal docNo As String, ByVal kd As String)

        mDocId = docId
        mCc = cc
        mDocNo = docNo
        mKd = kd
        ' Sets visibility to True again, so every newly built document starts visible whatever the
        ' field initializer says.
        mIsVisible = True
    End Sub

End Class
