''' <summary>
''' Holds which result-list columns are to be shown, as one Boolean flag per column plus a maximum
''' family count and a template path. Each private flag has a property that reads and writes its
''' backing field with no checks or side effects, so any combination of flags and any integer count
''' is accepted. Fields start as False, 0 or Nothing until they are set. A shared instance, showCol,
''' is created when the class is first used, giving callers a common set of choices.
''' </summary>
Public Class ShowColumn

    Private img As Boolean
    Private title As Boolean
    Private abst As Boolean
    Private filed As Boolean
    Private pub As Boolean
    Private rank As Boolean
    Private lds As Boolean
    Private stat As Boolean 'Legal status (short)
    Private app As Boolean
    Private inv As Boolean
    Private legalStat As Boolean
    Private corpAbst As Boolean
    Private cmtFam As Boolean
    Private cmtDoc As Boolean
    Private cmtVal As Boolean
    Private sgt As Boolean
    Private ipc As Boolean
    Private cpc As Boolean
    Private famId As Boolean
    Private fam As Boolean
    Private famLegalStat As Boolean
    Private docNoLink As Boolean
    Private opp As Boolean
    Private pdfLink As Boolean
    ''' <summary>
    ''' Stays Nothing until TemplatePath is set; the path is stored as given, with no check that it
    ''' exists.
    ''' </summary>
    Private tmplPath As String

    ''' <summary>
    ''' Read and written through MaxPatFamCnt. It starts at 0 and accepts any Integer, because there
    ''' is no range check.
    ''' </summary>
    Private maxFamCnt As Integer
    ''' <summary>
    ''' Shared default instance: every caller that uses ShowColumn.showCol reads and changes the
    ''' same flags. The public constructor still allows separate instances.
    ''' </summary>
    Public Shared showCol As ShowColumn = New ShowColumn

    ''' <summary>
    ''' Public field with no property wrapper; nothing in this class reads it.
    ''' </summary>
    Public useAsDef As Boolean
    Private exclbol As Boolean
    Private priobool As Boolean
    ''' <summary>
    ''' The explicit False equals the Boolean default, so Citation starts off like every other flag.
    ''' </summary>
    Private citationbool As Boolean = False
    ''' <summary>
    ''' A new instance has every flag off, MaxPatFamCnt at 0 and no template path.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Backed by citationbool; unlike the column properties, this name has no Col suffix.
    ''' </summary>
    Public Property Citation() As Boolean
        Get
            Return citationbool
        End Get
        Set(ByVal value As Boolean)
            citationbool = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by priobool; reading and writing have no side effects on other flags.
    ''' </summary>
    Public Property Prio() As Boolean
        Get
            Return priobool
        End Get
        Set(ByVal value As Boolean)
            priobool = value
        End Set
    End Property


    ''' <summary>
    ''' Backed by exclbol, a field kept separate from the column flags.
    ''' </summary>
    Public Property Excl() As Boolean
        Get
            Return exclbol
        End Get
        Set(ByVal value As Boolean)
            exclbol = value
        End Set
    End Property

    Public Property ImgCol() As Boolean
        Get
            Return Me.img
        End Get
        Set(ByVal value As Boolean)
            Me.img = value
        End Set
    End Property
    Public Property TitleCol() As Boolean
        Get
            Return Me.title
        End Get
        Set(ByVal value As Boolean)
            Me.title = value
        End Set
    End Property
    Public Property AbstCol() As Boolean
        Get
            Return Me.abst
        End Get
        Set(ByVal value As Boolean)
            Me.abst = value
        End Set
    End Property
    Public Property FiledCol() As Boolean
        Get
            Return Me.filed
        End Get
        Set(ByVal value As Boolean)
            Me.filed = value
        End Set
    End Property
    Public Property PubCol() As Boolean
        Get
            Return Me.pub
        End Get
        Set(ByVal value As Boolean)
            Me.pub = value
        End Set
    End Property
    Public Property RankCol() As Boolean
        Get
            Return Me.rank
        End Get
        Set(ByVal value As Boolean)
            Me.rank = value
        End Set
    End Property
    Public Property LdsCol() As Boolean
        Get
            Return Me.lds
        End Get
        Set(ByVal value As Boolean)
            Me.lds = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the short legal-status flag. LegalStatCol and FamLegalStatCol use separate fields,
    ''' so any of the three can be on at the same time.
    ''' </summary>
    Public Property StatCol() As Boolean
        Get
            Return Me.stat
        End Get
        Set(ByVal value As Boolean)
            Me.stat = value
        End Set
    End Property
    Public Property AppCol() As Boolean
        Get
            Return Me.app
        End Get
        Set(ByVal value As Boolean)
            Me.app = value
        End Set
    End Property
    Public Property InvCol() As Boolean
        Get
            Return Me.inv
        End Get
        Set(ByVal value As Boolean)
            Me.inv = value
        End Set
    End Property
    Public Property LegalStatCol() As Boolean
        Get
            Return Me.legalStat
        End Get
        Set(ByVal value As Boolean)
            Me.legalStat = value
        End Set
    End Property
    Public Property CorpAbstCol() As Boolean
        Get
            Return Me.corpAbst
        End Get
        Set(ByVal value As Boolean)
            Me.corpAbst = value
        End Set
    End Property
    Public Property CmtFamCol() As Boolean
        Get
            Return Me.cmtFam
        End Get
        Set(ByVal value As Boolean)
            Me.cmtFam = value
        End Set
    End Property
    Public Property CmtDocCol() As Boolean
        Get
            Return Me.cmtDoc
        End Get
        Set(ByVal value As Boolean)
            Me.cmtDoc = value
        End Set
    End Property
    Public Property CmtValCol() As Boolean
        Get
            Return Me.cmtVal
        End Get
        Set(ByVal value As Boolean)
            Me.cmtVal = value
        End Set
    End Property
    Public Property SgtCol() As Boolean
        Get
            Return Me.sgt
        End Get
        Set(ByVal value As Boolean)
            Me.sgt = value
        End Set
    End Property
    Public Property IpcCol() As Boolean
        Get
            Return Me.ipc
        End Get
        Set(ByVal value As Boolean)
            Me.ipc = value
        End Set
    End Property

    Public Property CpcCol() As Boolean
        Get
            Return Me.cpc
        End Get
        Set(ByVal value As Boolean)
            Me.cpc = value
        End Set
    End Property

    Public Property FamIdCol() As Boolean
        Get
            Return Me.famId
        End Get
        Set(ByVal value As Boolean)
            Me.famId = value
        End Set
    End Property

    Public Property FamCol() As Boolean
        Get
            Return Me.fam
        End Get
        Set(ByVal value As Boolean)
            Me.fam = value
        End Set
    End Property

    Public Property FamLegalStatCol() As Boolean
        Get
            Return Me.famLegalStat
        End Get
        Set(ByVal value As Boolean)
            Me.famLegalStat = value
        End Set
    End Property


    ''' <summary>
    ''' Named differently from its field maxFamCnt. The value is stored as given, so zero or
    ''' negative counts reach whatever code reads it.
    ''' </summary>
    Public Property MaxPatFamCnt() As Integer
        Get
            Return maxFamCnt
        End Get
        Set(ByVal value As Integer)
            maxFamCnt = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to docNoLink and follows the Show prefix instead of the Col suffix the column flags
    ''' use.
    ''' </summary>
    Public Property ShowDocNoLink() As Boolean
        Get
            Return Me.docNoLink
        End Get
        Set(ByVal value As Boolean)
            Me.docNoLink = value
        End Set
    End Property


    ''' <summary>
    ''' Maps to pdfLink, which is separate from docNoLink, so both link flags can be set
    ''' independently.
    ''' </summary>
    Public Property PdfDocLink() As Boolean
        Get
            Return Me.pdfLink
        End Get
        Set(ByVal value As Boolean)
            Me.pdfLink = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to opp; like every flag here it starts False until set.
    ''' </summary>
    Public Property OppCol() As Boolean
        Get
            Return Me.opp
        End Get
        Set(ByVal value As Boolean)
            Me.opp = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until set, so code that reads it must handle a missing template path.
    ''' </summary>
    Public Property TemplatePath() As String
        Get
            Return tmplPath
        End Get
        Set(ByVal value As String)
            tmplPath = value
        End Set
    End Property


End Class
