' Holds the per-document image-server state that the preparation and page-loading stages share: an
' imgSrvStat that moves from checking towards complete, a display text for it, and IsLoadItemPage
' pages. The status also decides which stage's loader id the item reports.
Namespace Download.Is

    Friend Class IsLoadItem
        Inherits LoadItemSep
#Region "enums"
        Public Enum eImgSrvStat
            IS_UNKNOWN = 0
            IS_CHECKING = 1
            IS_NOTAVAILABLE = 2
            IS_QUERIED = 3
            IS_LOADING = 4
            IS_COMPLETE = 5
            IS_SERVERDOWN = 6
        End Enum
#End Region

#Region "members"
        Protected m_iImgSrvStat As eImgSrvStat

#End Region

#Region "new"
        Sub New(ByVal oRelatedDoc As DownloadDocument)
            MyBase.New(oRelatedDoc)
            ' A new item starts as IS_CHECKING; a status already moved off IS_UNKNOWN is kept.
            If m_iImgSrvStat = eImgSrvStat.IS_UNKNOWN Then
                m_iImgSrvStat = eImgSrvStat.IS_CHECKING
            End If
        End Sub
#End Region

#Region "parcopy"
        ''' <summary>
        ''' When copying from a persisted item, only an IS_COMPLETE status is taken over, and the
        ''' document is then also flagged DONE_IS_PREP. Any other source status leaves this item's
        ''' own value unchanged. The source must be an IsLoadItem or the cast fails.
        ''' </summary>
        Protected Overrides Sub copyPersistendData(ByVal oLoadItem As LoadItem)
            MyBase.copyPersistendData(oLoadItem)

            Dim oIs As IsLoadItem
            oIs = oLoadItem

            If oIs.m_iImgSrvStat = eImgSrvStat.IS_COMPLETE Then
                m_iImgSrvStat = oIs.m_iImgSrvStat
                Me.relatedDoc.setStat(IsDefs.eLdStat.DONE_IS_PREP)
            End If

        End Sub

#End Region

#Region "Properties"
        Public Property imgSrvStat() As eImgSrvStat
            Get
                Return m_iImgSrvStat
            End Get
            Set(ByVal value As eImgSrvStat)
                m_iImgSrvStat = value
            End Set
        End Property

#End Region

        Public Function getIsStatusText() As String
            Select Case m_iImgSrvStat
                Case eImgSrvStat.IS_CHECKING
                    Return "Checking"
                Case eImgSrvStat.IS_QUERIED
                    Return "Queried"
                Case eImgSrvStat.IS_LOADING
                    Return "Queried"
                Case eImgSrvStat.IS_COMPLETE
                    Return "Complete"
                Case eImgSrvStat.IS_NOTAVAILABLE
                    Return "Not Available"
                Case eImgSrvStat.IS_SERVERDOWN
                    Return "unreachable"
                Case Else
                    Return "-"
            End Select
        End Function

        ''' <summary>
        ''' Only IS_LOADING reports the page stage's id; every other status, IS_COMPLETE included,
        ''' reports the preparation stage's id.
        ''' </summary>
        Public Overrides ReadOnly Property loaderId() As Int32
            Get
                If m_iImgSrvStat = eImgSrvStat.IS_LOADING Then
                    Return IsDownload.iGlobalId
                Else
                    Return Prepare.IsPrepDownload.iGlobalId
                End If
            End Get
        End Property

#Region "CreatePage"
        Protected Overrides Function createPage() As LoadItemPage
            Return New IsLoadItemPage(relatedDoc)
        End Function
#End Region

    End Class

End Namespace
