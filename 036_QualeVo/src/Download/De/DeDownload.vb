' Picks the DE image downloader for documents with country code DE, WO, GB or FR, and supplies the
' DeLoader and DeLoadItem the base download class works with; the constructor hands the base the
' three load states this loader uses.
Namespace Download.De
    Friend Class DeDownload
        Inherits BaseImageDownload

        ''' <summary>
        ''' running global increment of loader instances
        ''' </summary>
        Public Shared iGlobalId As Integer

        Public Sub New(ByVal oDM As DownloadManager)
            MyBase.New(oDM, IsDefs.eLdStat.DONE_OPS, IsDefs.eLdStat.LOADING_DE, IsDefs.eLdStat.DONE_DE)
        End Sub

        Public Overloads Overrides Sub Close()
            MyBase.Close()
        End Sub

        Public Shared ReadOnly Property loaderName() As String
            Get
                Return "DeDownload"
            End Get
        End Property

        Public Overrides ReadOnly Property priority() As Integer
            Get
                Return PRIO_DE
            End Get
        End Property

        ''' <summary>
        ''' Accepts only when the new image server is off, the base accepts, and the country code is
        ''' one of the four; e.g. cc "US" returns False even if the base accepts.
        ''' </summary>
        Public Overrides Function doesHandle(ByVal oPat As DownloadDocument) As Boolean
            If DorviRenGlob.UseNewImageServer Then Return False
            If MyBase.doesHandle(oPat) Then
                If oPat.cc = "DE" Or oPat.cc = "WO" Or oPat.cc = "GB" Or oPat.cc = "FR" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        Protected Overrides Function createLoader() As BaseLoader
            Return New DeLoader(Me)
        End Function

        Protected Overrides Function createLoadItem(ByVal oRelatedDoc As DownloadDocument) As LoadItem
            Return New DeLoadItem(oRelatedDoc)

        End Function

        ''' <summary>
        ''' Returns the shared iGlobalId, so all instances report the same value.
        ''' </summary>
        Public Overrides ReadOnly Property loaderId() As Integer
            Get
                Return iGlobalId
            End Get
        End Property

    End Class
End Namespace
