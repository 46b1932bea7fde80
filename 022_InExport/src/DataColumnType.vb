''' <summary>
''' Numeric identifiers for result-list column kinds, mostly spaced 100 apart; LastDocCmtStat and
''' LastFamCmtStat take the value right after their comment column (1501, 1801), while
''' HighValCmtStat has its own hundred.
''' </summary>
Public Enum DataColumnType
    DocNo = 100
    Image = 200
    Title = 300
    Abstract = 400
    Filed = 500
    Published = 600
    Applicant = 700
    Inventor = 800
    LegalStatus = 900
    IPC = 1000
    Segment = 1100
    CorpAbstract = 1200
    CorpAbstractAuthor = 1300
    CorpAbstractDate = 1400
    LastDocCmt = 1500
    LastDocCmtStat = 1501
    DocCmtAuthor = 1600
    DocCmtDate = 1700
    LastFamCmt = 1800
    LastFamCmtStat = 1801
    FamCmtAuthor = 1900
    FamCmtDate = 2000
    FamId = 2100
    Fam = 2200
    HighValCmt = 2300
    HighValCmtStat = 2400
    ValCmtAuthor = 2500
    ValCmtDate = 2600
    LegalStatLink = 2700
    CPC = 2800
    Priority = 2900
    Citation = 3000
    PDFLink = 3100
End Enum
