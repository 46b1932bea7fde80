''' <summary>
''' Numbers every request kind that the client sends to the server as the Type enum, and adds a
''' two-value Action enum. The numeric value of a Type member is what reaches the connection, so
''' existing values have to stay fixed. Several names share one value, so code that compares
''' requests should compare values, not names.
''' </summary>
Public Class ServerObject
  ''' <summary>
  ''' Type members with equal values are the same at run time. ToString on such a value returns one
  ''' of the names, and which one is not defined, so a logged name may show an alias.
  ''' </summary>
  Public Enum Type As Integer
    SBODbSearch = 0
    SBOSearchPatList = 1
    ''' <summary>
    ''' Value 2 is skipped, so 3 follows 1.
    ''' </summary>
    SBODbSearchMore = 3
    SBODownloadWithRs = 4
    SBOPostOrder = 5
    SBOPreOrder = 6
    SBODbSearchAss = 7
    SBOSetPatKdLst = 8
    SBOLogin = 9
    SBOChangePw = 10
    SBODownloadClmDsc = 11
    SBOPostOrderClmDsc = 12
    SBOPreOrderClmDsc = 13
    SBOResultSave = 14
    SBOResultAppend = 15

    SBORstAppend = 16
    SBORstOverview = 17

    SBORstPublish = 18
    SBORstPublishAddUsr = 19
    SBORstPublishChkUsr = 20
    SBORstPublishInfo = 21
    SBORstPublishRemove = 22
    SBORstSave = 23
    SBORstRename = 24
    SBOUploadPatents = 25
    SBORstCmpLocalDb = 26
    SBODownloadFamPre = 27
    SBODownloadPost = 28
    SBOGetRstMemLst = 29
    SBOUpdateINav = 30

    InGetSgtTree = 50
    InSetFamSgt = 51
    InGetFamSgt = 52
    SBODownloadBibData = 53
    InEvaluation = 54
    InAddSgtTree = 55
    InEvaluationExport = 56
    InEvaluationImport = 57
    InCmt = 58
    InCmtEdit = 59
    InUpdateApp = 60
    InGetAdminInfo = 61
    InGetPatLstFromSgt = 62
    InDeassignFam = 63
    InDropSegment = 64
    InUpdateLclSgt = 65
    InSetSgtPms = 66
    InSetUser = 67
    InSetGroup = 68
    InSetUserToGroup = 69
    InSgtPms = 70
    InSgtParLst = 71
    SBOUpdateIPC = 72
    SBOUpdateInvTitle = 73
    SBOUpdatePrio = 74
    InSgtDetail = 75
    InNtfyOnSgtAss = 76
    InEvAdminGet = 77
    InEvAdminSet = 78
    SBORef = 79
    SBOGetAssUni = 80
    InSetFields = 81
    InGlobSrch = 82
    SBOGetUserInfo = 83
    SBOPublSegmPatDet = 84
    SBOPublSegmSetToTop = 85
    SBOChkSuperAdmin = 86
    SBOSetCCFilter = 87

    InSetRstToSgt = 101
    SBOUpdate50 = 102
    SBOUpdDwnldBib = 103
    SBOUpdDwnldFamPre = 104
    SBOLogout = 105

    SBORstRemove = 106

    SBOUpdate50CCDocNoKd = 107
    SBOStbDocUpd = 108

    InUploadDocId = 109
    InCopySgtGrp = 110
    InRenameSgtGrp = 111
    SBOViewerSgtNtyfy = 112
    SBODbSearchMoreFam = 113
    SBOSearchHistory = 114
    SBOGetWordList = 115
    InAdditionalField = 116
    SBORequestManager = 117
    InGlobalSearch6 = 118
    InSgtTreeToSvrTab = 119
    SBODownloadMemberData = 120
    SBORstCompare = 121

    SBODownloadCSV = 122
    SBOPubSgtImgLst = 123

    SBOPatNumSearch = 124

    SBODownloadXml = 125
    SBODownloadXmlBrum = 126
    InDocComment = 127
    SBODownloadDocData = 128

    SBOGetNetworkInfo = 129
    SBOTranslateFullText = 130
    SBOPortableLogin = 131
    SBOUserOptions = 132
    SBONetworkOptions = 133

    InAddFldNew = 134
    SBODocumentLink = 135
    SBOAssCls = 136

    AnlTopIpc = 137
    AnlTopCc = 138
    AnlTopSegmAnl = 139
    AnlTopMemPerYear = 140
    AnlTopApp = 141
    AnlGraphAppPerYear = 142
    SBOSemantikSearch = 143
    AnlTopEv = 144
    AnlTopRs = 145

    UserAss = 146
    NetworkLogo = 147
    ''' <summary>
    ''' Values are not listed in order here: 149 comes before 148, so read the number, not the
    ''' position.
    ''' </summary>
    AnlTopCpc = 149
    InEvaluation2 = 148
    InavInternAdmin = 150
    PublicAdmin = 151

    AnlTopIpcNew = 152
    AnlOptions = 153
    InCopySgtTree = 154
    InMembasedSgt = 155

    ''' <summary>
    ''' Shares 153 with AnlOptions, so a request sent under either name is the same number, and
    ''' ToString may print either name.
    ''' </summary>
    sbosipassStandard = 153

    ''' <summary>
    ''' Requests that only the newer client sends; they go on numbering after 155.
    ''' </summary>
    SetLeadFamData = 156
    InErrorReport = 157
    InGetUseridBySession = 158
    SipServerObject = 159
    RequestManagerUtf8Send = 160
    InDeleteSgtTree = 161

    ''' <summary>
    ''' Other names that the calling parts use for the requests above.
    ''' </summary>
    SBOGETNetComments = InSetFields
    SBOSetMemberStats = InAdditionalField
    pms_ApplGrp = UserAss
    ClassAssGroup = UserAss
    UserOption = SBOUserOptions
    comments = InSetFields
    newComments = InCmt
    lockpatent = InCmtEdit
    Member = InCmtEdit
    C_DATADOWNLOAD = SBODownloadDocData
    C_ADDITIONALFIELD = InAddFldNew
    C_DOCCOMMENTS = InDocComment
    S_DOCUMENTARBITRATION = InCmt
    PATENT_NUMBER_SEARCH = SBOPatNumSearch
    PATENT_NUMBER_COMMA_SEARCH = SBOSearchPatList
    GET_PUBSEGMENT = InGetSgtTree
    SET_MEMID_TO_PUBSEGMENT = InSetFamSgt
    RESULT_AS_CSV = SBODownloadCSV
    COMPARE_RESULT_SETS = SBORstCompare
    UPLOAD_MEM_BY_LIST = SBOUploadPatents
    GET_MEM_BY_RESULT_SET = SBOGetRstMemLst
    RETR_DOWN_ALL1 = SBODownloadBibData
    ORDER_FAMPRE = SBOPreOrder
  End Enum

  ''' <summary>
  ''' Action numbers of the analysis options request: 1 reads, 2 writes.
  ''' </summary>
  Public Enum Action As Integer
    ''' <summary>
    ''' No member has the value 0, so a default Action variable holds a value that matches neither
    ''' name.
    ''' </summary>
    GetOptions = 1
    SetOptions = 2
  End Enum
End Class
