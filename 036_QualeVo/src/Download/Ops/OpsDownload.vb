' Wires the generic image-download machinery to OPS: it supplies an OpsLoader with a configurable
' SOAP endpoint, OpsLoadItem items, the OPS status values, and a fixed loader id. New items whose
' inquiry is already done are saved at once.
Namespace Download.Ops
    Friend Class OpsDownload
        Inherits BaseImageDownload
        ''' <summary>
        ''' Shared by all instances, so every OpsDownload reports the same loader id.
        ''' </summary>
        Public Shared iGlobalId As Integer = -100
        Public Sub New(ByVal oDM As DownloadManager)
            ' Statuses passed in order: the state items start from, the loading state, and the
            ' done state for this loader.
            MyBase.New(oDM, IsDefs.eLdStat.UNHANDLED, IsDefs.eLdStat.LOADING_OPS, IsDefs.eLdStat.DONE_OPS)
            Dim oTools As New IsTools
            oTools.ClearLog()
        End Sub

        Public Overrides Sub Close()
            MyBase.Close()
        End Sub

        Public Shared ReadOnly Property loaderName() As String
            Get
                Return "OpsDownload"
            End Get
        End Property
        Public Overrides ReadOnly Property priority() As Integer
            Get
                Return PRIO_OPS
            End Get
        End Property
        Protected Overrides Function createLoader() As BaseLoader
            Dim oRet As New OpsLoader(Me)
            ' The "opsendpoint" option, read with an empty default, is passed on to the loader on
            ' every creation.
            oRet.OverrideSoapEndPoint(DataBase.Common.INavOptions.GetOptValStr("opsendpoint", ""))
            Return oRet
        End Function
        Protected Overrides Function createLoadItem(ByVal oRelatedDoc As DownloadDocument) As LoadItem
            Return New OpsLoadItem(oRelatedDoc)
        End Function
        Public Overrides ReadOnly Property loaderId() As Integer
            Get
                Return iGlobalId
            End Get
        End Property
        ''' <summary>
        ''' An item can arrive with inquiry already done when it took over that flag from a replaced
        ''' item; it is saved right away.
        ''' </summary>
        Protected Overrides Sub preprocessNewLoadItem(ByVal oPat As LoadItem)
            Dim p As OpsLoadItem = oPat
            If p.inqDone Then
                saveDoc(oPat)
            End If
        End Sub
        Public Overrides Function doesHandle(ByVal oPat As DownloadDocument) As Boolean
            Return MyBase.doesHandle(oPat)
        End Function
    End Class
End Namespace

''' <summary>
''' Inquiry contract: returns success as a Boolean and hands the result text back through outResult.
''' </summary>
Public MustInherit Class OpsClient
    Public MustOverride Function DocumentInquiry(ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByRef outResult As String) As Boolean
End Class
