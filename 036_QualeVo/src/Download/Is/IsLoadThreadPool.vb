' Creates IsLoadThread workers at below-normal priority and holds the IsCommunicator they all use.
' call_sendGetPageDataReturn lets threads raise the pool's sendGetPageDataReturn event, which only
' the declaring class may raise; IsLoader handles that event.
Namespace Download.Is

    Friend Class IsLoadThreadPool
        Inherits BaseThreadPool

        Public Event sendGetPageDataReturn(ByVal oPats As Hashtable)
        Private m_oIsInstance As IsCommunicator
        Public Sub New()
            priority = Threading.ThreadPriority.BelowNormal
        End Sub

        Public Property IsInstance() As IsCommunicator
            Get
                Return m_oIsInstance
            End Get
            Set(ByVal value As IsCommunicator)
                m_oIsInstance = value

            End Set
        End Property
        Protected Overrides Function createThread() As BaseThread
            Return New IsLoadThread
        End Function
        Public Function getFreeThread() As IsLoadThread
            Return getFreeThreadBase()
        End Function

        Public Sub call_sendGetPageDataReturn(ByVal oPats As Hashtable)
            RaiseEvent sendGetPageDataReturn(oPats)
        End Sub
    End Class

End Namespace
