' Builds an undo, cut, copy, paste, delete and select-all menu for a SipFlatTextBox and runs the
' chosen action on its inner TextBox. Each item's Name is its ItemType number as text, which
' GetItemIndex and the click handler turn back into an ItemType.
Namespace Controls
Public Class StandardContextMenu
Inherits SipContextMenu

  Private meTextBox As SipFlatTextBox = Nothing

  Public Sub New(ByVal inTextBox As SipFlatTextBox)
    meTextBox = inTextBox
    AddItem("Undo", ItemType.Undo)
    Me.Items.Add(New ToolStripSeparator)
    AddItem("Cut", ItemType.Cut)
    AddItem("Copy", ItemType.Copy)
    AddItem("Paste", ItemType.Paste)
    AddItem("Delete", ItemType.Delete)
    Me.Items.Add(New ToolStripSeparator)
    AddItem("Select All", ItemType.SelectAll)

    Me.ShowImageMargin = False
    Me.ShowCheckMargin = False
  End Sub

  Public Enum ItemType
    Undo = 1
    Cut = 2
    Copy = 3
    Paste = 4
    [Delete] = 5
    SelectAll = 6
  End Enum

  Public Sub AddItem(ByVal inText As String, ByVal key As Long)
    InsertItem(inText, key, Me.Items.Count)
  End Sub

  Public Sub InsertItem(ByVal inText As String, ByVal key As Long, ByVal pos As Long)
    Me.Items.Insert(pos, CreateItem(inText, key))
  End Sub

  ''' <summary>
  ''' Finds the first item whose numeric Name equals t; separators have no numeric name. It returns
  ''' Count when none matches, which InsertItem treats as appending.
  ''' </summary>
  Public Function GetItemIndex(ByVal t As ItemType) As Long
    Dim i As Integer
    Dim itm As ToolStripItem
    For i = 0 To Me.Items.Count - 1
      itm = Me.Items(i)
      If IsNumeric(itm.Name) Then
        If Convert.ToInt32(itm.Name) = t Then Return i
      End If
    Next
    Return Me.Items.Count
  End Function

  Private Function CreateItem(ByVal inText As String, ByVal key As Long) As ToolStripItem
    Dim menuItem As New ToolStripMenuItem(CorrectText(inText))
    menuItem.Name = GetStr(key)
    Return menuItem
  End Function

  Private Function CorrectText(ByVal inText As String) As String
    ' Indents each label by four spaces, as the image and check margins are hidden.
    Return "    " & inText
  End Function

  Private Function GetStr(ByVal t As ItemType) As String
    Return Convert.ToInt32(t).ToString()
  End Function

  Private Sub StandardContextMenu_ItemClicked(ByVal sender As Object, ByVal srcCtrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Me.ItemClicked
    Dim typ As ItemType = Convert.ToInt32(sender.name)
    If typ = ItemType.Undo Then
      meTextBox.TextBox.Undo()
    ElseIf typ = ItemType.Cut Then
      meTextBox.TextBox.Cut()
    ElseIf typ = ItemType.Copy Then
      meTextBox.TextBox.Copy()
    ElseIf typ = ItemType.Paste Then
      ' After pasting, the whole text gets the box's own font and colours, dropping pasted
      ' formatting, and the caret then goes to the start with nothing selected.
      meTextBox.TextBox.Paste()
      meTextBox.TextBox.SelectAll()
      meTextBox.TextBox.SelectionFont = meTextBox.TextBox.Font
      meTextBox.TextBox.SelectionColor = meTextBox.TextBox.ForeColor
      meTextBox.TextBox.SelectionBackColor = meTextBox.TextBox.BackColor
      meTextBox.TextBox.Select(0, 0)
    ElseIf typ = ItemType.Delete Then
      meTextBox.TextBox.SelectedText = ""
    ElseIf typ = ItemType.SelectAll Then
      meTextBox.TextBox.SelectAll()
    End If
  End Sub

End Class
End Namespace
