' Builds the view model for a dialog that picks one search from a segment's existing searches. The
' constructor copies each search object in the given Hashtable into a local Search item, marks the
' item whose id equals the given selected id as ActualSearch, and then sorts the list. Title,
' SearchList and ActualSearch raise change notifications for binding. OkCommand sets meIsOK and
' then calls CloseAction, so the view must assign CloseAction before the command can run.
Imports IxsaLix.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Input
Imports WPFCommon

Public Class FormSegmentSearchModelView
   Inherits WPFCommon.BaseViewModel


#Region "Variables"

   ''' <summary>
   ''' Read by the caller after the dialog closes; only OK sets it to True.
   ''' </summary>
   Public meIsOK As Boolean = False
   Private meSelectedId As Long = 0
   Private meActualSearch As Search
   Private meSrchLst As New List(Of Search)

#End Region ' Variables

#Region "Properties"

   Private m_title As String = ""
   Public Property Title As String
      Get
         Return m_title
      End Get
      Set(ByVal value As String)
         m_title = value
         OnPropertyChanged("Title")
      End Set
   End Property

   Public Property SearchList As List(Of Search)
      Get
         Return meSrchLst
      End Get
      Set(ByVal value As List(Of Search))
         meSrchLst = value
         OnPropertyChanged("SearchList")
      End Set
   End Property

   Public Property ActualSearch As Search
      Get
         Return meActualSearch
      End Get
      Set(ByVal value As Search)
         meActualSearch = value
         OnPropertyChanged("ActualSearch")
      End Set
   End Property

#Region "Commandos"

#Region "Ok-Button"

   ''' <summary>
   ''' Command to exec OK
   ''' </summary>
   Private meOkCommand As ICommand
   Public ReadOnly Property OkCommand() As ICommand
      Get
         If meOkCommand Is Nothing Then
            meOkCommand = New RelayCommand(AddressOf OK)
         End If
         Return meOkCommand
      End Get
   End Property

   Private meClose As Action
   Public Property CloseAction() As Action
      Get
         Return meClose
      End Get
      Set(ByVal value As Action)
         meClose = value
      End Set
   End Property

#End Region ' Ok-Button


#End Region ' Commandos

#End Region ' Properties

#Region "Methods"

   ''' <summary>
   ''' Init the Data
   ''' </summary>
   ''' <param name="inSrchLst">HashTable of existing Searches within the Source-Segment.</param>
   ''' <param name="selId"></param>
   Public Sub New(ByVal inSrchLst As Hashtable, ByVal selId As Long)

      ' Set through the property so the change notification fires.
      Title = Glob(113)

      meSelectedId = selId

      InitSearchList(inSrchLst)
   End Sub

   ''' <summary>
   ''' Init the Search-List
   ''' </summary>
   ''' <param name="srchLst">HashTable with Search objects.</param>
   Private Sub InitSearchList(ByVal srchLst As Hashtable)

      '' init the templist
      For Each sObj As IxsaLix.Types.Search.Object In srchLst.Values
         ' Hashtable values come back in no defined order, which is why the list is sorted
         ' afterwards.
         AddSearch(sObj)
      Next


      ' The matching runs over every item, so if several share the selected id the last one wins,
      ' and with no match ActualSearch stays Nothing; the field is set directly, so no change
      ' notification is raised here.
      For Each srch As Search In meSrchLst
         If srch.SearchId = meSelectedId Then
            meActualSearch = srch
         End If
      Next

      meSrchLst.Sort(New SearchComparer())

   End Sub

   ''' <summary>
   ''' Add a Search to the local List
   ''' </summary>
   ''' <param name="sObj">SearchObj to add</param>
   Private Sub AddSearch(ByVal sObj As IxsaLix.Types.Search.Object)

      Dim srchItem As New Search

      ' An id of 0 gets no modification time, while any other id copies lModTme from the source
      ' object.
      If sObj.id = 0 Then
         srchItem.SearchId = sObj.id
         srchItem.SearchName = sObj.name
         srchItem.LModTme = Nothing
      Else
         srchItem.SearchId = sObj.id
         srchItem.SearchName = sObj.name
         srchItem.LModTme = sObj.lModTme
      End If
      meSrchLst.Add(srchItem)

   End Sub

   ''' <summary>
   ''' Send my response
   ''' </summary>
   Private Sub OK()
      meIsOK = True
      ' Invoked unconditionally, so CloseAction must already be assigned.
      meClose.Invoke()
   End Sub

#End Region ' Methods


End Class
