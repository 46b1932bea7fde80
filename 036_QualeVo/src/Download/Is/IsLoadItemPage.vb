Namespace Download.Is

    ''' <summary>
    ''' A page of an image server item, with the page status the server reported for it.
    ''' </summary>
    Friend Class IsLoadItemPage
        Inherits LoadItemPage

        ''' <summary>
        ''' The values are 0, 2, 4 and 8, one bit each.
        ''' </summary>
        Public Enum ePageStatus
            PS_SRV_UNKNOWN = 0 'not queried
            PS_SRV_AVAILABLE = 2 'queried. could be displayed
            PS_SRV_WORKING = 4 'queried. not ready to display
            PS_SRV_QUERIED = 8 'the image server makes no difference between ps_srv_available and ps_srv_working - ps_srv_working is set in case of "working" and "available" alike
        End Enum
        Private m_lIsStatus As ePageStatus

        Sub New(ByVal oDoc As DownloadDocument)
            MyBase.New(oDoc)
        End Sub

        Public Property isStatus() As ePageStatus
            Get
                Return m_lIsStatus
            End Get
            Set(ByVal value As ePageStatus)
                m_lIsStatus = value
            End Set
        End Property

    End Class

End Namespace
