''' <summary>
''' Base for every downloader. The active flag decides whether new lists are accepted.
''' Deactivating cancels everything still queued.
''' </summary>
Friend MustInherit Class BaseDownload
    Protected m_bDwnldActive As Boolean
    Public Enum eLdTyp
        LT_ALL        ' ALL defined docTyps
        LT_FP         ' Only Fullpatent CD files
        LT_FIGS         ' Only pages
    End Enum
    Protected m_oLoadData As New Download.LoadData

    ''' <summary>
    ''' Starts a download transferring download documents from the cache 
    ''' download interface to the associated download implementation.
    ''' </summary>
    ''' <param name="oDwnldLst">
    ''' Contains the referred documents to load.
    ''' </param>
    ''' <param name="dwnldGui">
    ''' Contains an implementation pointer the gui interface for download
    ''' implementations to propagate possible state changes.
    ''' </param>
    ''' <returns>Must return true if it is still able to handle 
    ''' the loading of the given list, and false if it is not</returns>
    ''' <remarks></remarks>
    Public MustOverride Function startDownload( _
        ByRef oDwnldLst As IDictionary(Of String, Download.ILoadListItem), _
        ByRef dwnldGui As QualeVo.GUI.GuiInterface) As Boolean

    ''' <summary>
    ''' Method for subclasses to notify the start of a multi 
    ''' document edit
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Sub notifyStartMultiEdit()
    ''' <summary>
    ''' Method for subclasses to notify the end of a multi 
    ''' document edit
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride Sub notifyEndMultiEdit()
    ''' <summary>
    ''' Read only property to get the id of the derived class.
    ''' </summary>
    Public MustOverride ReadOnly Property loaderId() As Integer
    ''' <summary>
    ''' This function must be called to remove unmanaged ressources.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Close()

    End Sub
    Private m_bIsActive As Boolean = True
    Public Overridable ReadOnly Property isActive() As Boolean
        Get
            Return m_bIsActive
        End Get
    End Property
    Public Sub Deactivate()
        ' The guard makes a second Deactivate a no-op, so queued documents are cancelled only
        ' once.
        If m_bIsActive = False Then Exit Sub
        m_bIsActive = False
        ' Queued documents are set to UNHANDLED, not DONE_CANCELED.
        cancelDownload(IsDefs.eLdStat.UNHANDLED)
    End Sub
    Public Sub Activate()
        m_bIsActive = True
    End Sub
    ''' <summary>
    ''' Calling this on the base always throws. Each downloader type must declare its own Shared
    ''' loaderName with Shadows.
    ''' </summary>
    Public Shared ReadOnly Property loaderName() As String
        Get
            Dim oTools As New iNavTools
            oTools.ThrowException("loaderName has to be shadowed")
            Return ""
        End Get
    End Property
    Public ReadOnly Property loadData() As Download.LoadData
        Get
            Return m_oLoadData
        End Get
    End Property
    ''' <summary>
    ''' Determines wether the downloader is active or not.
    ''' </summary>
    ''' <value></value>
    ''' <returns>false, if the downloader is idle</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isDwnldActive() As Boolean
        Get
            ' True while checkStatus on the load data reports False.
            Return Not m_oLoadData.checkStatus
        End Get
    End Property
    ''' <summary>
    ''' Overridable routine for subclasses to decide wether or not they
    ''' handle a given PATENT_OBJ to load
    ''' </summary>
    ''' <param name="oPat">The PATENT_OBJ that should be loaded</param>
    ''' <returns>True, if the subclassed downloader can handle the PATENT_OBJ, false otherwise</returns>
    ''' <remarks></remarks>
    Public Overridable Function doesHandle(ByVal oPat As DownloadDocument) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Cancels every document currently in the load list and sets each one to lSetToStat.
    ''' </summary>
    Public Sub cancelDownload( _
        Optional ByVal lSetToStat As IsDefs.eLdStat = IsDefs.eLdStat.DONE_CANCELED)
        ' The items are copied out first and the read-only list is handed back before
        ' cancelling. The per-item cancel deletes from the load list, so it never runs while
        ' that list is being enumerated.
        Dim vList As New List(Of Download.ILoadListItem)
        With loadData
            Dim oDocs As IDictionary(Of String, Download.ILoadListItem) = _
                .getReadOnlyLoadList
            For Each oDocKVP As KeyValuePair(Of String, Download.ILoadListItem) In oDocs
                Dim oDoc As Download.ILoadListItem = oDocKVP.Value
                vList.Add(oDoc)
            Next
            ' Every getReadOnlyLoadList is paired with this call.
            .ungetReadOnlyLoadList(oDocs)
        End With
        cancelDownload(vList, lSetToStat)
    End Sub
    Public Sub cancelDownload( _
        ByVal oDwnldLst As List(Of Download.ILoadListItem), _
        ByVal lSetToStat As IsDefs.eLdStat)
        ' GUI multi-edit brackets are opened only for more than one item. An empty or
        ' single-item list gets no bracket, and an empty list changes nothing.
        If oDwnldLst.Count > 1 Then
            notifyStartMultiEdit()
        End If
        For Each oPat As Download.ILoadListItem In oDwnldLst
            cancelDownload(oPat, lSetToStat)
        Next
        If oDwnldLst.Count > 1 Then
            notifyEndMultiEdit()
        End If
    End Sub

    Public Overridable Sub cancelDownload(ByVal oPat As Download.ILoadListItem, ByVal lSetToStat As IsDefs.eLdStat)
        ' resetStat runs before setStat, so the reset cannot clear the new state.
        oPat.resetStat()
        oPat.setStat(lSetToStat)
        loadData.deleteFromLoadlist(oPat, True)
    End Sub
End Class
