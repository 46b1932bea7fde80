Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Windows.Threading

''' <summary>
''' ObservableCollection that may be changed from any thread. A CollectionChanged handler that
''' belongs to a dispatcher object (a WPF view of the list) is called on that object's thread and
''' the change waits for it; other handlers are called on the thread that made the change.
''' </summary>
Public Class ThreadSafeObservableCollection(Of T)
    Inherits ObservableCollection(Of T)
    Implements INotifyCollectionChanged

    Public Shadows Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

    Protected Overrides Sub OnCollectionChanged(ByVal e As NotifyCollectionChangedEventArgs)
        MyBase.OnCollectionChanged(e)

        Dim handlers As NotifyCollectionChangedEventHandler = CollectionChangedEvent
        If handlers Is Nothing Then
            Return
        End If

        Using BlockReentrancy()
            For Each handler As NotifyCollectionChangedEventHandler In handlers.GetInvocationList()
                Dim dispObj = TryCast(handler.Target, DispatcherObject)
                If dispObj IsNot Nothing AndAlso Not dispObj.CheckAccess() Then
                    dispObj.Dispatcher.Invoke(handler, Me, e)
                Else
                    handler(Me, e)
                End If
            Next
        End Using
    End Sub
End Class
