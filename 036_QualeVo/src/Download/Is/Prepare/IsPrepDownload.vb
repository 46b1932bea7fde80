Imports QualeVo.Templates
Imports ELNEZO
Imports QualeVo.Download.[Is]
Imports QualeVo.Download.[Is].Prepare

Namespace Download.Is.Prepare
    ''' <summary>
    ''' First step: asks the image server to check, prepare and query documents before their pages
    ''' are downloaded.
    ''' </summary>
    Friend Class IsPrepDownload
        Inherits BaseLoadingDownload
#Region "members"
        ''' <summary>
        ''' This is a writable shared field. loaderId and the download step's lookups read its
        ''' current value.
        ''' </summary>
        Public Shared iGlobalId As Int32 = -100


#End Region

#Region "New"
        Public Sub New(ByVal oDM As DownloadManager)
            MyBase.New(oDM, IsDefs.eLdStat.UNHANDLED, IsDefs.eLdStat.LOADING_IS_PREP, IsDefs.eLdStat.DONE_IS_PREP, IsDefs.eLdStat.DONE_IS_PREP)
        End Sub

#End Region

#Region "close"
        Public Overrides Sub Close()
            MyBase.Close()
        End Sub

#End Region

#Region "subclassing"
        Public Shared ReadOnly Property loaderName() As String
            Get
                Return "IsPrepDownload"
            End Get
        End Property


        Protected Overrides Sub directFinishRaiseMissingEvents(ByVal oPat As LoadItem)

            'under ongoing conditions we dont get any events until pages are loading
            'so raise missing start call here
            MyBase.directFinishRaiseMissingEvents(oPat)

            'in addition to start raise the doc info event if available
            'of course only if pgCnt > 0 (so they are available!!)

            If oPat.pgCnt > 0 Then
                saveDoc(oPat)
            End If

            'further we do not raise the page data, that will be done
            'once the first time every page data is requested (whether ampty or data)

        End Sub

        Public Overrides Function doesHandle(ByVal oPat As DownloadDocument) As Boolean
            ' A document already loading in this step is kept, even if a later check below would
            ' reject it.
            If (oPat.isSetStat(m_lSetToStatOnLoad)) Then Return True
            ' Otherwise a document needs the required status and must not already be done,
            ' canceled or failed.
            If Not (oPat.isSetStat(m_lDependsOnStat)) Then Return False
            If (oPat.isSetStat(m_lSetToStatOnDone)) Then Return False
            If (oPat.isSetStat(m_lSetToStatOnSucc)) Then Return False
            If (oPat.isSetStat(IsDefs.eLdStat.DONE_CANCELED)) Then Return False
            If (oPat.isSetStat(IsDefs.eLdStat.DONE_FAILED)) Then Return False
            Return True
        End Function

        Protected Overrides Function createLoader() As BaseLoader
            Return New IsPrepLoader(Me)
        End Function

        Protected Overrides Function createLoadItem(ByVal oRelatedDoc As DownloadDocument) As LoadItem
            ' The download step's item is reused if one exists, so both steps share one status.
            If oRelatedDoc.getSubData(IsDownload.iGlobalId) Is Nothing Then
                Return New IsLoadItem(oRelatedDoc)
            Else
                Return oRelatedDoc.getSubData(IsDownload.iGlobalId)
            End If
        End Function

        Public Overrides ReadOnly Property loaderId() As Int32
            Get
                Return iGlobalId
            End Get
        End Property

        Protected Overrides ReadOnly Property syncLoadCount() As Int32
            Get
                Return 50
            End Get
        End Property
#End Region


    End Class

End Namespace
