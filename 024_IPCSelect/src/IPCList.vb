' Caches classification items read through a FileIPCData source, which the constructor opens from
' the file IPC in the application base directory. Every item found is stored once by id in
' meItemList. The key and term dictionaries hold only id arrays, keyed by the trimmed, lower-cased
' search text, and are resolved against meItemList. Each lookup checks its cache first and queries
' the data source only on a miss. Data-source events are re-raised, with a single found item
' wrapped in an array.
Imports System.Math
Imports System.Exception
Imports System.IO.File
Imports System.Diagnostics.Debug
Public Class IPCList
  Private WithEvents meIpcData As FileIPCData = Nothing
  Private meItemList As Dictionary(Of Int32, IPCItem)
  Private meKeyEqItemList As Dictionary(Of String, Int32)
  Private meKeyItemList As Dictionary(Of String, Int32())
  Private meTermItemList As Dictionary(Of String, Int32())

  Public Sub New()
    meItemList = New Dictionary(Of Int32, IPCItem)
    meKeyEqItemList = New Dictionary(Of String, Int32)
    meKeyItemList = New Dictionary(Of String, Int32())
    meTermItemList = New Dictionary(Of String, Int32())
    meIpcData = New FileIPCData
    meIpcData.OpenFile(AppDomain.CurrentDomain.BaseDirectory & "\IPC")
  End Sub

  ''' <summary>
  ''' A Nothing result is not cached, so a missing id is queried again on every call.
  ''' </summary>
  Public Function GetItemById(ByVal id As Int32) As IPCItem
    If (meItemList.ContainsKey(id)) Then
      Return meItemList(id)
    Else
      Dim itm As IPCItem = meIpcData.GetItemById(id)
      If (Not (itm Is Nothing)) Then
        meItemList.Add(id, itm)
      End If
      Return itm
    End If
  End Function

  Public Function GetItemByKey(ByVal inKey As String) As IPCItem
    Dim key As String = inKey.Trim.ToLower
    ' The item for a cached key is always in meItemList, because both are added together below and
    ' nothing is removed.
    If meKeyEqItemList.ContainsKey(key) Then
      Return meItemList(meKeyEqItemList(key))
    Else
      Dim itm As IPCItem = meIpcData.GetItemByKey(key)
      If (Not (itm Is Nothing)) Then
        If (Not (meItemList.ContainsKey(itm.Id))) Then
          meItemList.Add(itm.Id, itm)
        End If
        meKeyEqItemList.Add(key, itm.Id)
      End If
      Return itm
    End If
  End Function

  Public Function GetItemsByKey(ByVal inKey As String) As IPCItem()
    Return GetItemsByKey(inKey, 0)
  End Function

  Public Function GetItemsByKey(ByVal inKey As String, ByVal limit As Int32) As IPCItem()
    Return GetItemsByString(inKey, True, limit)
  End Function

  Public Function GetItemsByTerm(ByVal inTerm As String) As IPCItem()
    Return GetItemsByString(inTerm, False, 0)
  End Function

  ''' <summary>
  ''' A cached result is reused whatever the limit, so for the same text only the first search's
  ''' limit takes effect. A term cache hit raises ItemFound once with the whole set, since no search
  ''' runs to report items one by one.
  ''' </summary>
  Public Function GetItemsByString(ByVal inString As String, ByVal isKey As Boolean, ByVal limit As Int32) As IPCItem()
    Dim itms As IPCItem() = New IPCItem() {}
    Dim key As String = inString.Trim.ToLower
    Dim ids As Int32() = New Int32() {}
    Dim dic As Dictionary(Of String, Int32())
    If (isKey) Then
      dic = meKeyItemList
    Else
      dic = meTermItemList
    End If
    If dic.ContainsKey(key) Then
      itms = GetItemList(dic(key))
      If (Not isKey) Then
        RaiseEvent ItemFound(itms)
      End If
    Else
      Dim abort As Boolean = False
      If (isKey) Then
        itms = meIpcData.GetItemsByKey(key, limit, False)
      Else
        itms = meIpcData.GetAllItems(key, abort)
      End If
      ' If abort comes back True, the found items are still returned but are not cached, so the
      ' same text is searched again next time.
      If (Not abort) Then
        Me.AddItemsToList(itms, ids)
        dic.Add(key, ids)
      End If
    End If
    Return itms
  End Function

  Private Function GetItemList(ByVal ids() As Int32) As IPCItem()
    Dim ret As New List(Of IPCItem)
    For Each i As Int32 In ids
      If meItemList.ContainsKey(i) Then
        ret.Add(meItemList(i))
      End If
    Next
    Return ret.ToArray
  End Function

  Private Sub AddItemsToList(ByVal itms() As IPCItem, ByRef ids() As Int32)
    Dim idList As New List(Of Int32)
    For Each itm As IPCItem In itms
      If (Not (meItemList.ContainsKey(itm.Id))) Then
        meItemList.Add(itm.Id, itm)
      End If
      idList.Add(itm.Id)
    Next
    ids = idList.ToArray
  End Sub

  Public Event ItemComparison(ByVal searchString As String, ByVal itm As IPCItem, _
          ByRef isMatch As Boolean, ByRef isTreated As Boolean)

  Public Event ItemFound(ByVal itms() As IPCItem)

  Public Event Progress(ByVal act As Int64, ByVal max As Int64, ByRef cancel As Boolean)

  Private Sub meIpcData_ItemComparison(ByVal searchString As String, _
    ByVal itm As IPCItem, ByRef isMatch As Boolean, _
    ByRef isTreated As Boolean) Handles meIpcData.ItemComparison
    RaiseEvent ItemComparison(searchString, itm, isMatch, isTreated)
  End Sub

  Private Sub IPCList_ItemFound(ByVal itm As IPCItem) Handles meIpcData.ItemFound
    RaiseEvent ItemFound(New IPCItem() {itm})
  End Sub

  Private Sub meIpcData_Progress(ByVal act As Int64, _
        ByVal max As Int64, ByRef cancel As Boolean) Handles meIpcData.Progress
    RaiseEvent Progress(act, max, cancel)
  End Sub

End Class
