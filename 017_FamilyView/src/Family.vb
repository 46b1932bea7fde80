''' -------------------------------------------------------------------
''' <summary>
''' Class represent the family
''' </summary>
''' <remarks></remarks>
''' -------------------------------------------------------------------
Public Class Family
    Private mFamId As Int64
    Private mRepraesDocId As Int64 'representative Doc id
    Private mShowAllMembers As Boolean
    ''' <summary>
    ''' Filled separately from mMemIds, and nothing in this class keeps the two lists matched. Both
    ''' start empty in the constructor.
    ''' </summary>
    Private mMems As List(Of Member)
    Private mMemIds As List(Of Int64)
    ''' <summary>
    ''' The expand point, position, size and hover flag change only through the Set… methods, while
    ''' the selection point and flags have public setters.
    ''' </summary>
    Private mExpandX As Integer
    Private mExpandY As Integer
    Private mSelX As Integer
    Private mSelY As Integer
    Private mPosY As Integer
    Private mPosX As Integer
    Private mWidth As Integer
    Private mHeight As Integer
    Private mIsSelected As Boolean
    Private mIsVisible As Boolean
    Private mHover As Boolean


    ''' <summary>
    ''' Content makes the designer serialize the items of the list rather than the list reference.
    ''' The getter returns the live list, so callers who add to it change this family.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property Members As List(Of Member)
        Get
            Return mMems
        End Get
        Set(ByVal value As List(Of Member))
            mMems = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property MemIds As List(Of Int64)
        Get
            Return mMemIds
        End Get
        Set(ByVal value As List(Of Int64))
            mMemIds = value
        End Set
    End Property

    Public Property FamId As Int64
        Get
            Return mFamId
        End Get
        Set(ByVal value As Int64)
            mFamId = value
        End Set
    End Property

    Public Property RepraesentDocId As Int64
        Get
            Return mRepraesDocId
        End Get
        Set(ByVal value As Int64)
            mRepraesDocId = value
        End Set
    End Property

    Public Property ShowAllMembers As Boolean
        Get
            Return mShowAllMembers
        End Get
        Set(ByVal value As Boolean)
            mShowAllMembers = value
        End Set
    End Property

    Public Property IsSelected As Boolean
        Get
            Return mIsSelected
        End Get
        Set(ByVal value As Boolean)
            mIsSelected = value
        End Set
    End Property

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

    Public ReadOnly Property ExpandX As Integer
        Get
            Return mExpandX
        End Get
    End Property

    Public ReadOnly Property ExpandY As Integer
        Get
            Return mExpandY
        End Get
    End Property

    Public ReadOnly Property PosX As Integer
        Get
            Return mPosX
        End Get
    End Property

    Public ReadOnly Property PosY As Integer
        Get
            Return mPosY
        End Get
    End Property

    Public ReadOnly Property Width As Integer
        Get
            Return mWidth
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            Return mHeight
        End Get
    End Property

    Public ReadOnly Property Hover As Boolean
        Get
            Return mHover
        End Get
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
    ''' Counts only visible documents across all members. Example: members with 3 and 2 documents,
    ''' one of them hidden, give 4.
    ''' </summary>
    Public ReadOnly Property CountTotal As Long

        Get
            Dim total As Long = 0

            For Each m As Member In mMems
                For Each d As Document In m.Documents
                    If d.IsVisible Then
                        total += 1
                    End If
                Next
            Next

            Return total
        End Get

    End Property

    ''' <summary>
    ''' Hidden documents are ignored. The result is True when there are no members or no visible
    ''' documents, because no document can fail the test.
    ''' </summary>
    Public ReadOnly Property AllSelected As Boolean

        Get
            For Each m As Member In mMems
                For Each d As Document In m.Documents
                    If d.IsSelected = False And d.IsVisible = True Then
                        Return False
                    End If
                Next
            Next

            Return True
        End Get


    End Property

    ''' <summary>
    ''' Compares the RepraesentDocId of the family passed in, not this family's own, against this
    ''' family's documents. It is True as soon as one document with that id is selected.
    ''' </summary>
    Public ReadOnly Property RepraesentativeSelected(ByVal f As Family) As Boolean

        Get
            For Each m As Member In mMems
                For Each d As Document In m.Documents
                    If f.RepraesentDocId = d.DocId AndAlso d.IsSelected Then
                        Return True
                    End If
                Next
            Next

            Return False
        End Get


    End Property

    Public Sub SetExpandPos(ByVal x As Integer, ByVal y As Integer)
        mExpandX = x
        mExpandY = y
    End Sub
    Public Sub SetSize(ByVal width As Integer, ByVal height As Integer)
        mWidth = width
        mHeight = height
    End Sub
    Public Sub SetPosition(ByVal x As Integer, ByVal y As Integer)
        mPosX = x
        mPosY = y
    End Sub
    Public Sub SetHover(ByVal hover As Boolean)
        mHover = hover
    End Sub

    ''' <summary>
    ''' Only the id, the empty lists and the expand point are set here. Position, size, selection
    ''' and visibility keep their default values of 0 and False.
    ''' </summary>
    Public Sub New(ByVal FamId As Int64)
        mFamId = FamId
        mRepraesDocId = 0
        mMems = New List(Of Member)
        mMemIds = New List(Of Long)
        mShowAllMembers = False
        mExpandX = 0
        mExpandY = 0
    End Sub


    ''' <summary>
    ''' Builds a new list on each call, in member order, and includes hidden documents, unlike
    ''' CountTotal. The Document objects themselves are shared with the members.
    ''' </summary>
    Public ReadOnly Property AllDocs() As List(Of Document)
        Get
            Dim docs As New List(Of Document)
            For Each m As Member In Members
                For Each d As Document In m.Documents
                    docs.Add(d)
                Next
            Next
            Return docs
        End Get
    End Property

End Class
