''' <summary>
''' Offers one entry point to the classification data: it creates an IPCList, which opens the data
''' file, and passes every lookup straight to it. The list's ItemComparison, ItemFound and Progress
''' events are re-raised. ByRef arguments such as isMatch and cancel flow back to the list, so a
''' handler here can set them.
''' </summary>
Public Class Itf

  Private WithEvents meItemList As IPCList

  Public Sub New()
    meItemList = New IPCList
  End Sub

  ''' <summary>
  ''' Gives an empty string for an unknown id, otherwise the item text cut before its first pair of
  ''' adjacent letters.
  ''' </summary>
  Public Function GetIPCName(ByVal id As Int32) As String
    Dim itm As IPCItem = meItemList.GetItemById(id)
    If itm Is Nothing Then
      Return ""
    Else
      Return itm.GetShortName
    End If
  End Function

  Public Function GetItemById(ByVal ipcId As Int32) As IPCItem
    Return meItemList.GetItemById(ipcId)
  End Function

  Public Function GetItemsByKey(ByVal key As String) As IPCItem()
    Return GetItemsByKey(key, 0)
  End Function

  Public Function GetItemsByKey(ByVal key As String, ByVal limit As Int32) As IPCItem()
    Return meItemList.GetItemsByKey(key, limit)
  End Function

  Public Function GetItemsByTerm(ByVal term As String) As IPCItem()
    Return meItemList.GetItemsByTerm(term)
  End Function

  Public Function GetItemByKey(ByVal key As String) As IPCItem
    Return meItemList.GetItemByKey(key)
  End Function

  Public Event ItemComparison(ByVal searchString As String, ByVal itm As IPCItem, _
          ByRef isMatch As Boolean, ByRef isTreated As Boolean)

  Public Event ItemFound(ByVal itms() As IPCItem)

  Public Event Progress(ByVal act As Int64, ByVal max As Int64, ByRef cancel As Boolean)

  Private Sub meItemList_ItemComparison(ByVal searchString As String, _
    ByVal itm As IPCItem, ByRef isMatch As Boolean, _
    ByRef isTreated As Boolean) Handles meItemList.ItemComparison
    RaiseEvent ItemComparison(searchString, itm, isMatch, isTreated)
  End Sub

  Private Sub meItemList_ItemFound(ByVal itms() As IPCItem) Handles meItemList.ItemFound
    RaiseEvent ItemFound(itms)
  End Sub

  Private Sub meItemList_Progress(ByVal act As Int64, _
        ByVal max As Int64, ByRef cancel As Boolean) Handles meItemList.Progress
    RaiseEvent Progress(act, max, cancel)
  End Sub
End Class
