Namespace Download
    ''' <summary>
    ''' Subclass of BaseLoadingDownload used by all loaders with can download
    ''' fullPatent CD Files.
    ''' A subclass of BaseLoadingDownload which handles the download of FullTextFiles.
    ''' </summary>
    ''' <remarks></remarks>
    Friend MustInherit Class BaseImageDownload : Inherits BaseLoadingDownload
        ''' <summary>
        ''' Every image download uses DONE_SUCCESS_LOAD as its success state. lSetToStatFail becomes
        ''' the done state, which is set on both success and failure.
        ''' </summary>
        Public Sub New( _
            ByVal oDM As DownloadManager, _
            ByVal lDependsOnStat As IsDefs.eLdStat, _
            ByVal lSetToStatLoad As IsDefs.eLdStat, _
            ByVal lSetToStatFail As IsDefs.eLdStat)

            MyBase.New(oDM, lDependsOnStat, lSetToStatLoad, _
                        lSetToStatFail, IsDefs.eLdStat.DONE_SUCCESS_LOAD)
        End Sub
        Public Overrides Sub Close()
            MyBase.Close()
        End Sub
        Public Overrides Function doesHandle(ByVal oPat As DownloadDocument) _
        As Boolean
            If MyBase.doesHandle(oPat) = False Then Return False
            ' Besides the state checks of the base, the document must have at least part of
            ' DC_PREPARE_METHODS set.
            If oPat.isPartlySetMethod(DownloadDocument.eDocRequestMethod.DC_PREPARE_METHODS) = False Then Return False
            Return True
        End Function
        ''' <summary>
        ''' The procedence of this loaders queue entries. Comparing queue enties, Lower priority or 
        ''' 'greater' entries will be taken more likely.
        ''' </summary>
        ''' <value></value>
        ''' <returns>An integer value with the precedence (lower value -> precedent) </returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property priority() As Integer
    End Class
End Namespace
