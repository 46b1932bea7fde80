' Decides which documents the image-server page stage takes over, and supplies its loader and load
' items. A document is accepted only after the preparation stage has stored an IsLoadItem for it
' whose imgSrvStat is IS_COMPLETE. That same item is reused, so the status set during preparation
' carries over. IsLoader does the fetching. When the communicator reports the server back,
' IsLoader calls notifyServerWentOnline, which forwards the report to the DownloadManager.
Imports QualeVo.Download.[Is]
Imports QualeVo.Download.[Is].Prepare

Namespace Download.Is
    Friend Class IsDownload
        Inherits BaseImageDownload

        Public Shared iGlobalId As Int32 = -100

        Public Sub New(ByVal oDM As DownloadManager)
            MyBase.New(oDM, IsDefs.eLdStat.DONE_IS_PREP, IsDefs.eLdStat.LOADING_IS, IsDefs.eLdStat.DONE_IS)
        End Sub
        Public Overrides Sub Close()
            MyBase.Close()
        End Sub

        Public Sub notifyServerWentOnline()
            dwnldMng.notifyIsWentOnline()
        End Sub

#Region "subclassing"
        Public Shared ReadOnly Property loaderName() As String
            Get
                Return "IsDownload"
            End Get
        End Property

        Public Overrides ReadOnly Property priority() As Int32
            Get
                Return PRIO_IS
            End Get
        End Property

        ''' <summary>
        ''' Returns False when the new image server is in use, when the base rejects the document,
        ''' or when there is no loader or the server is offline. Past those checks only a prepared
        ''' item in IS_COMPLETE is accepted, so an item still IS_QUERIED returns False.
        ''' </summary>
        Public Overrides Function doesHandle(ByVal oPat As DownloadDocument) As Boolean

            If DorviRenGlob.UseNewImageServer Then
                Return False
            End If
            If Not MyBase.doesHandle(oPat) Then
                Return False
            End If

            Dim oIs As IsLoader
            oIs = getLoader
            If oIs Is Nothing Then
                Return False
            End If
            If Not oIs.serverOnline Then
                Return False
            End If

            'now check whether transMgr says, we can load the pages
            If oPat.getSubData(Prepare.IsPrepDownload.iGlobalId) Is Nothing Then
                Return False
            End If

            Dim oItm As IsLoadItem
            oItm = oPat.getSubData(Prepare.IsPrepDownload.iGlobalId)
            If oItm.imgSrvStat = IsLoadItem.eImgSrvStat.IS_COMPLETE Then
                Return True
            End If
            Return False
        End Function

        Protected Overrides Function createLoader() As BaseLoader
            Return New IsLoader(Me)
        End Function

        ''' <summary>
        ''' The item stored under the preparation stage's id is shared when present, so both stages
        ''' work on one object.
        ''' </summary>
        Protected Overrides Function createLoadItem(ByVal oRelatedDoc As DownloadDocument) As LoadItem
            Dim oIs As IsLoadItem
            If oRelatedDoc.getSubData(Prepare.IsPrepDownload.iGlobalId) Is Nothing Then
                oIs = New IsLoadItem(oRelatedDoc)
            Else
                oIs = oRelatedDoc.getSubData(Prepare.IsPrepDownload.iGlobalId)
            End If
            Return oIs
        End Function

        Public Overrides ReadOnly Property loaderId() As Int32
            Get
                Return iGlobalId
            End Get
        End Property
#End Region


    End Class

End Namespace
