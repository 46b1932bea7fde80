' Base for loader items that first run a separate inquiry step, after which they are no longer
' loaded. The inquiry flag is carried over with the other persistent data when an item is replaced
' on its document.
Namespace Download
    Friend MustInherit Class LoadItemSep
        Inherits LoadItem

        Private m_bInqDone As Boolean

        Sub New(ByVal oRelatedDoc As DownloadDocument)
            MyBase.New(oRelatedDoc)
        End Sub

        ''' <summary>
        ''' The cast assumes the previous item under this loaderId is also a LoadItemSep.
        ''' </summary>
        Protected Overrides Sub copyPersistendData(ByVal oLoadItem As LoadItem)
            MyBase.copyPersistendData(oLoadItem)
            Dim old As LoadItemSep = oLoadItem
            Me.m_bInqDone = old.m_bInqDone
        End Sub

        Public Property inqDone() As Boolean
            Get
                Return m_bInqDone
            End Get
            Set(ByVal Value As Boolean)
                m_bInqDone = Value
            End Set
        End Property
        ''' <summary>
        ''' Once inquiry is done, the item stops being loadable even when it is not loading.
        ''' </summary>
        Public Overrides ReadOnly Property canBeLoaded() As Boolean
            Get
                If MyBase.canBeLoaded And (inqDone = False) Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
    End Class
End Namespace
