''' <summary>
''' Holds one section's text, original document number, language and gray flag, and derives its
''' display behaviour from its type. All three constructors funnel into SubNew, which starts only
''' abstracts expanded. Title sections are always expanded, bold and shown without a caption. Every
''' other known type gets a localized caption, which FullTextHandler prints with an expand marker.
''' </summary>
Public Class FullTextSection
    Public Text As String = ""
    Public OrgDocNo As String = ""
    Public LG As String = ""
    Public Type As FullTextType = FullTextType.None
    Public MakeGray As Boolean = False

    Private meExpanded As Boolean = False

    Public Sub New(ByVal inText As String, ByVal inType As FullTextType)
        SubNew(inText, "", inType, False)
    End Sub

    Public Sub New(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType)
        SubNew(inText, inOrgDocNo, inType, False)
    End Sub

    Public Sub New(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType, ByVal inMakeGray As Boolean)
        SubNew(inText, inOrgDocNo, inType, inMakeGray)
    End Sub

    Private Sub SubNew(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType, ByVal inMakeGray As Boolean)
        Text = inText
        OrgDocNo = inOrgDocNo
        Type = inType
        MakeGray = inMakeGray
        meExpanded = (inType = FullTextType.Abstract)
    End Sub


    Public ReadOnly Property Caption() As String
        Get
            If Type = FullTextType.Title Then Return ""
            If Type = FullTextType.Abstract Then Return LngSelect.ExtendedInterface.Abstract
            If Type = FullTextType.Claims Then Return LngSelect.ExtendedInterface.Claims
            If Type = FullTextType.Description Then Return LngSelect.ExtendedInterface.Description
            If Type = FullTextType.Comment Then Return LngSelect.ExtendedInterface.CorporateAbstract
            If Type = FullTextType.Family Then Return LngSelect.ExtendedInterface.ZenvaTec
            ' Types without a label, including None, get an empty caption.
            Return ""
        End Get
    End Property

    Public Property Expanded() As Boolean
        Get
            If Type = FullTextType.Title Then Return True
            Return meExpanded
        End Get
        Set(ByVal value As Boolean)
            meExpanded = value
        End Set
    End Property
    Public ReadOnly Property ShowCaption() As Boolean
        Get
            Return (Type <> FullTextType.Title)
        End Get
    End Property
    Public ReadOnly Property Bold() As Boolean
        Get
            Return Type = FullTextType.Title
        End Get
    End Property


End Class
