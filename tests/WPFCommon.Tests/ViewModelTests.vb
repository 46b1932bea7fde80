Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Input
Imports WPFCommon

''' <summary>
''' The view-model pieces of WPFCommon as 041's view models use them, without a WPF window.
''' </summary>
Public Class ViewModelTests

    Private Class Node
        Inherits BaseViewModel

        Private m_Name As String
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
                OnPropertyChanged("Name")
            End Set
        End Property
    End Class

    <Fact>
    Public Sub PropertySetterRaisesPropertyChangedWithItsName()
        Dim node As New Node()
        Dim names As New List(Of String)
        AddHandler node.PropertyChanged, Sub(s, e) names.Add(e.PropertyName)

        node.Name = "Segment"

        Assert.Equal({"Name"}, names)
    End Sub

    <Fact>
    Public Sub CommandRunsItsActionWithTheParameterAndCanAlwaysExecute()
        Dim received As Object = Nothing
        Dim cmd As ICommand = New RelayCommand(Sub(assignFlag) received = assignFlag)

        Assert.True(cmd.CanExecute(Nothing))
        cmd.Execute(True)

        Assert.Equal(True, received)
    End Sub

    <Fact>
    Public Sub ChangeOnAWorkerThreadReachesTheListenerOfTheList()
        Dim list As New ThreadSafeObservableCollection(Of String)()
        Dim actions As New List(Of NotifyCollectionChangedAction)
        ' A WPF view listens through the interface; a listener that is no dispatcher object is called
        ' on the changing thread (the dispatcher's Invoke is not implemented in Mono).
        AddHandler CType(list, INotifyCollectionChanged).CollectionChanged, Sub(s, e) actions.Add(e.Action)

        ' As SegmentTree fills its list on the thread RebuildLocalTree starts.
        Dim worker As New Thread(Sub()
                                     list.Add("Loading information ...")
                                     list.Clear()
                                 End Sub)
        worker.Start()
        worker.Join()

        Assert.Equal({NotifyCollectionChangedAction.Add, NotifyCollectionChangedAction.Reset}, actions.ToArray())
    End Sub

End Class
