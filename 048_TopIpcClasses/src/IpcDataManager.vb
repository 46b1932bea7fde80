' Wraps an IPCSelect.Itf lookup object and fetches items by id, by search term or by
' classification key. Keys are trimmed of whitespace and slashes before the lookup. Each returned
' item's Text is cleaned in place: runs of spaces are collapsed, XML tags are removed and entities
' are converted. The wrapped object's ItemFound event gets the same cleanup before it is raised
' again. Its Progress event is passed on unchanged, including the ByRef cancel flag.
Imports System
Imports IPCSelect
Imports IxsaLix.Data
Imports IxsaLix.Data.XML

Public Class IpcDataManager
   Private WithEvents _ipcData As New IPCSelect.Itf


   Public Event ItemFound(itms As IPCSelect.IPCItem())

   Public Event Progress(act As Long, max As Long, ByRef cancel As Boolean)

   Public Function ContainsKey(ipcId As Integer) As Boolean
       Dim itm As IPCSelect.IPCItem = _ipcData.GetItemById(ipcId)
       Return itm IsNot Nothing
   End Function

   Public Function GetNode(ipcId As Integer) As IPCItem
       Dim itms() As IPCSelect.IPCItem
       ' The single result goes into a one-element array so CorrectItemText can be reused. A
       ' Nothing result stays Nothing because CorrectItemText skips null entries.
       itms = {_ipcData.GetItemById(ipcId)}
       CorrectItemText(itms)
       Return itms(0)
   End Function

   Public Function GetItemsByTerm(inTerm As String) As IPCItem()
       Dim itms() As IPCSelect.IPCItem

       itms = _ipcData.GetItemsByTerm(inTerm)
       Call CorrectItemText(itms)
       Return itms
   End Function


   Public Function GetItemsByKey(inKey As String) As IPCItem()
       Dim itms() As IPCSelect.IPCItem

       itms = _ipcData.GetItemsByKey(TrimIpcKey(inKey), 5 * 60 * 1000)
       Call CorrectItemText(itms)
       Return itms
   End Function
   Public Function GetItemByKey(inKey As String) As IPCSelect.IPCItem
       Dim itm As IPCSelect.IPCItem

       itm = _ipcData.GetItemByKey(TrimIpcKey(inKey))

       Dim itms() As IPCSelect.IPCItem
       itms = {itm}
       Call CorrectItemText(itms)
       Return itms(0)
   End Function

   Private Function TrimIpcKey(key As String) As String
       Dim sKey As String = key.Trim
       ' Trims in three passes so that spaces inside the slashes are also removed, for example " /
       ' A01B / " becomes "/ A01B /", then " A01B ", then "A01B".
       sKey = sKey.Trim(New Char() {"/"c}).Trim
       Return sKey
   End Function

   Public Shared Function GetShortIpcName(ByVal inString As String) As String
       Dim objIpcParser As New IPCSelect.IPCStringParser
       Dim objItm As IPCSelect.IPCItem

       objItm = objIpcParser.CreateItemFromKey(inString)

       ' Returns an empty string when the parser cannot build an item from the input.
       If objItm Is Nothing Then Return ""

       Return objItm.GetKey(True)
   End Function

   Public Function GetHighestLevelItem(key As String) As IPCSelect.IPCItem()
       Dim itms() As IPCSelect.IPCItem = _ipcData.GetItemsByKey(TrimIpcKey(key), 5 * 60 * 1000)
       ' A value of -1 means no level has been seen yet, and the loop keeps the smallest Level.
       ' With no items, lvl stays -1, so no filtering or sorting happens.
       Dim lvl As Integer = -1
       For Each itm As IPCSelect.IPCItem In itms
           If itm.Level < lvl Or lvl = -1 Then lvl = itm.Level
       Next

       If lvl > -1 Then
           Dim lst As New List(Of IPCSelect.IPCItem)
           Dim srt As New IPCSelect.IPCItemSorter
           For Each itm As IPCSelect.IPCItem In itms
               ' Keeps the top level and the level directly below it. For example, levels
               ' {3,4,5,4} give lvl 3, which keeps 3, 4 and 4 and drops 5.
               If itm.Level = lvl Or itm.Level = lvl + 1 Then
                   lst.Add(itm)
               End If
           Next
           itms = lst.ToArray
           srt.SortIPCList(itms)
       End If

       Call CorrectItemText(itms)

       Return itms
   End Function

   Private Sub meIpcData_ItemFound(itms() As IPCSelect.IPCItem) Handles _ipcData.ItemFound
       Call CorrectItemText(itms)
       RaiseEvent ItemFound(itms)
   End Sub

   Private Sub CorrectItemText(ByRef itms() As IPCSelect.IPCItem)
       ' Changes the item objects themselves, so callers and event subscribers see the cleaned
       ' Text.
       For Each itm As IPCSelect.IPCItem In itms
           If itm IsNot Nothing Then
               ' Replaces longer runs first. For example, seven spaces become three after the
               ' 5-space pass and then one after the 3-space pass.
               itm.Text = itm.Text.Replace(StrDup(5, " "), " ").Replace(StrDup(4, " "), " ").Replace(StrDup(3, " "), " ").Replace(StrDup(2, " "), " ")
               itm.Text = EntityConverter.RemoveXMLTags(itm.Text)
               itm.Text = EntityConverter.Convert(itm.Text, True)
           End If

       Next
   End Sub

   Private Sub meIpcData_Progress(act As Long, max As Long, ByRef cancel As Boolean) Handles _ipcData.Progress
       RaiseEvent Progress(act, max, cancel)
   End Sub


End Class
