' Declares the codes used to tag view events, full-text sections, button clicks and columns, plus
' small link types for the flat text box. Each link subclass passes a fresh index from
' LinkIndex.GetNew and its display text to the base Link, then keeps its own payload: a document
' id with flags, a sort id with a tooltip, or a full-text section. The payload is read-only after
' construction.
Imports SipServerComm
Imports System.ComponentModel
Imports IxsaLix

''' <summary>
''' Values jump from 12 to 14, so no member has the value 13.
''' </summary>
Public Enum EventType
    TextChange = 1
    RTFChange = 2
    Clear = 3
    List = 4
    DocNo = 5
    FullText = 6
    GetText = 7
    SetImage = 8
    Progress = 9
    ActImage = 10
    SetPDFEnabled = 11
    DocNoIco = 12
    SetTransButton = 14
    SetDocCmtStat = 15
    SetHasLink = 16
    PagesLoaded = 17
    MemStat = 18
    SetTransStatus = 19
End Enum

Public Enum FullTextType
    None = 0
    Title = 1
    Abstract = 2
    Claims = 3
    Description = 4
    Comment = 5
    Family = 6
End Enum

''' <summary>
''' The on/off pairs (4–9) come in consecutive values, while the search kinds form a separate range
''' starting at 100.
''' </summary>
Public Enum ButtonClickType
    DocComment = 1
    Forward = 2
    Back = 3
    CheckOn = 4
    CheckOff = 5
    NotRelOn = 6
    NotRelOff = 7
    SelOn = 8
    SelOff = 9
    SearchIPC = 100
    SearchAPP = 101
    SearchINV = 102
End Enum

''' <summary>
''' Values are spaced by 5 or 10 rather than consecutive.
''' </summary>
Public Enum Column
    Doc = 10
    LS = 20
    Lnk = 25
    PDF = 30
    AppNo = 35
    Pub = 40
    Filed = 50
End Enum

'------------------------------------------------

Public Class DocIdLink : Inherits Controls.SipFlatTextBox.Link

    Private mDocId As Long = 0
    Private mIsPdf As Boolean = False
    Private mIsLs As Boolean = False
    Private mIsDocLink As Boolean = False

    ''' <summary>
    ''' The argument order is IsLs before IsPdf, which differs from the field order, so callers must
    ''' pass the flags in this order.
    ''' </summary>
    Public Sub New(ByVal inDocId As Long, ByVal txt As String, ByVal inIsLs As Boolean, ByVal inIsPdf As Boolean, ByVal inIsDocLink As Boolean)
        MyBase.New(LinkIndex.GetNew, txt)
        mDocId = inDocId
        mIsPdf = inIsPdf
        mIsLs = inIsLs
        mIsDocLink = inIsDocLink
    End Sub

    Public ReadOnly Property DocId() As Long
        Get
            Return mDocId
        End Get
    End Property


    Public ReadOnly Property IsLs() As Boolean
        Get
            Return mIsLs
        End Get
    End Property


    Public ReadOnly Property IsPdf() As Boolean
        Get
            Return mIsPdf
        End Get
    End Property

    Public ReadOnly Property IsDocLink() As Boolean
        Get
            Return mIsDocLink
        End Get
    End Property

End Class

Public Class MemStatLink : Inherits Controls.SipFlatTextBox.Link

    Private mDocId As Long = 0

    ''' <summary>
    ''' The base text is empty, so this link carries only a document id.
    ''' </summary>
    Public Sub New(ByVal inDocId As Long)
        MyBase.New(LinkIndex.GetNew, "")
        mDocId = inDocId
    End Sub

    Public ReadOnly Property DocId() As Long
        Get
            Return mDocId
        End Get
    End Property

End Class

Public Class SortLink : Inherits Controls.SipFlatTextBox.Link

    Private mSortId As Integer = 0

    Public Sub New(ByVal sortId As Integer, ByVal txt As String)
        ' Delegates to the three-argument constructor with an empty tooltip.
        Me.New(sortId, txt, "")
    End Sub

    Public Sub New(ByVal sortId As Integer, ByVal txt As String, ByVal inToolTip As String)
        MyBase.New(LinkIndex.GetNew, txt)
        Me.ToolTip = inToolTip
        mSortId = sortId
    End Sub

    Public ReadOnly Property Sort() As Integer
        Get
            Return mSortId
        End Get
    End Property

End Class

Public Class SectionLink : Inherits Controls.SipFlatTextBox.Link

    Private mType As FullTextType = FullTextType.None

    ''' <summary>
    ''' The section type has no setter and stays fixed for the life of the link.
    ''' </summary>
    Public Sub New(ByVal t As FullTextType, ByVal txt As String)
        MyBase.New(LinkIndex.GetNew, txt)
        mType = t
    End Sub

    Public ReadOnly Property Type() As FullTextType
        Get
            Return mType
        End Get
    End Property

End Class
