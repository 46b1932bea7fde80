' Builds the right-click menu for one segment node in the segment tree. It enables or disables
' entries based on the segment's permission and folder flags, and routes clicks back to the tree
' view and the segment list. Init must run before the menu is shown, because it stores the tree
' view, the list and the segment id that every handler uses, and it rebuilds the items. Each
' item's Name holds its ItemAction number as text, which is how a click is mapped back to an
' action.
Option Explicit On
Option Strict On

Imports SipServerComm

Public Class TreeContextMenu
  Inherits IxsaLix.Controls.SipContextMenu

  ''' <summary>
  ''' Values become item names through ActToS. Copy and paste have values, but Init never creates
  ''' items for them.
  ''' </summary>
  Private Enum ItemAction
    standard = 1
    add = 2
    delete = 3
    details = 4
    rename = 5
    copy = 6
    paste = 7
  End Enum

  Private meTreeView As PublicSegmentTreeView = Nothing
  Private meSegmentList As PublicSegmentList = Nothing
  Private meSgtId As Long = 0

  Public Sub Init(inTreeView As PublicSegmentTreeView, inSegmentList As PublicSegmentList, sgtId As Long)
    meTreeView = inTreeView
    meSegmentList = inSegmentList
    meSgtId = sgtId

    Me.ShowImageMargin = False
    Me.ShowCheckMargin = True

    Items.Clear()
    ' Names are the enum number as text, so standard becomes "1"; GetItem looks items up by this
    ' name and the click handlers parse it back.
    Items.Add(LngSelect.LocalisationDb.GetLng(2422)).Name = ActToS(ItemAction.standard)
    Items.Add(New ToolStripSeparator)
    Items.Add(LngSelect.LocalisationDb.GetLng(1633)).Name = ActToS(ItemAction.add)
    Items.Add(LngSelect.LocalisationDb.GetLng(1634)).Name = ActToS(ItemAction.delete)
    Items.Add(LngSelect.LocalisationDb.GetLng(1164)).Name = ActToS(ItemAction.rename)

    Items.Add(New ToolStripSeparator)
    Items.Add(LngSelect.LocalisationDb.GetLng(1630)).Name = ActToS(ItemAction.details)

    ' These items get CheckType.None, so among the named items only the standard entry keeps the
    ' default check style.
    SpecificItemCheckStyle.Add(GetItem(ItemAction.add), CheckType.None)
    SpecificItemCheckStyle.Add(GetItem(ItemAction.delete), CheckType.None)
    SpecificItemCheckStyle.Add(GetItem(ItemAction.details), CheckType.None)
    SpecificItemCheckStyle.Add(GetItem(ItemAction.rename), CheckType.None)

    If GetItem(ItemAction.copy) IsNot Nothing Then SpecificItemCheckStyle.Add(GetItem(ItemAction.copy), CheckType.None)
    If GetItem(ItemAction.paste) IsNot Nothing Then SpecificItemCheckStyle.Add(GetItem(ItemAction.paste), CheckType.None)

    Dim tsmiStandard As ToolStripMenuItem = GetItem(ItemAction.standard)
    ' Checked when this segment id equals the configured default public segment.
    tsmiStandard.Checked = IsStandardSegment(meSgtId)

    ' A top-level segment that is not the user's own folder cannot be made the standard segment.
    If (meSegmentList(meSgtId).IsTopLevel = True) And (Not meSegmentList(meSgtId).IsMyFolder) Then
      GetItem(ItemAction.standard).Enabled = False
      ' Copy and paste are never added to Items, so GetItem returns Nothing for them. Hence
      ' these checks, here and where their check style is set.
      If GetItem(ItemAction.copy) IsNot Nothing Then GetItem(ItemAction.copy).Enabled = False
    End If

    ' Below Write permission, delete and rename are disabled. Add stays enabled only when the
    ' segment id is 50.
    If meSegmentList(meSgtId).Pms < SegmentPermission.Write Then
      If meSgtId <> 50 Then
        GetItem(ItemAction.add).Enabled = False
      End If
      GetItem(ItemAction.delete).Enabled = False
      GetItem(ItemAction.rename).Enabled = False
      If GetItem(ItemAction.paste) IsNot Nothing Then GetItem(ItemAction.paste).Enabled = False
    End If

    ' The user's own folder can never be deleted or renamed, whatever its permission.
    If meSegmentList(meSgtId).IsMyFolder Then
      GetItem(ItemAction.delete).Enabled = False
      GetItem(ItemAction.rename).Enabled = False
      If GetItem(ItemAction.copy) IsNot Nothing Then GetItem(ItemAction.copy).Enabled = False
    End If
  End Sub

  Private Function IsStandardSegment(sgtId As Long) As Boolean
    Return (Glob.Options.DefaultPublicSegment = sgtId)
  End Function

  Private Function GetItem(t As ItemAction) As ToolStripMenuItem
    ' Items.Item(String) finds an item by Name and returns Nothing when none matches, and CType
    ' passes Nothing through.
    Return CType(Me.Items.Item(ActToS(t)), ToolStripMenuItem)
  End Function

  Private Function ActToS(act As ItemAction) As String
    Return CInt(act).ToString
  End Function

  Private Sub ME_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles Me.Closing
    ' Clears the temporary selection on the node when the menu closes, whichever way it closes.
    meTreeView.SetTemporarySelection(meSgtId, False)
  End Sub

  Private Sub ME_ItemClicked(sender As Object, srcCtrl As Control, e As ToolStripItemClickedEventArgs) Handles Me.ItemClicked
    HandleItemAction(CType(CInt(e.ClickedItem.Name), ItemAction))
  End Sub

  ''' <summary>
  ''' Reacts only when the sender is the standard item; HandleItemAction then reads that item's
  ''' current Checked state.
  ''' </summary>
  Private Sub TreeContextMenu_CheckClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Me.CheckClicked
    If sender Is GetItem(ItemAction.standard) Then
      HandleItemAction(CType(CInt(e.ClickedItem.Name), ItemAction))
    End If
  End Sub

  Private Sub HandleItemAction(itmAct As ItemAction)
    Dim tsmiSgm As ToolStripMenuItem = GetItem(ItemAction.standard)
    ' Checked makes this segment the default, for example id 12 calls SetDefaultSegment(12).
    ' Unchecked clears the default with 0.
    If itmAct = ItemAction.standard Then
      If tsmiSgm.Checked Then
        meSegmentList.SetDefaultSegment(CInt(meSgtId))
      Else
        meSegmentList.SetDefaultSegment(0)
      End If
    ElseIf itmAct = ItemAction.add Then
      meTreeView.AddNewNode(meSgtId)
    ElseIf itmAct = ItemAction.delete Then
      If ShowDeleteBox(True) Then
        ' The node is marked in progress before the asynchronous server delete starts.
        meTreeView.SetNodeProgress(meSgtId, True)
        meSegmentList.DeleteServerSegmentAsync(meSgtId)
      End If
    ElseIf itmAct = ItemAction.details Then
      Dim frmDet As New FormSegmentDetails
      ' The dialog is modal, so the segment is refreshed only after it closes.
      frmDet.ShowDialog(meSegmentList(meSgtId), meSegmentList)
      meSegmentList.UpdateSingleSegment(meSgtId)
    ElseIf itmAct = ItemAction.rename Then
      meTreeView.EditNode(meSgtId)
    ElseIf itmAct = ItemAction.copy Then
      meTreeView.CopySgt(meSgtId)
    ElseIf itmAct = ItemAction.paste Then
      meTreeView.PasteSgt(meSgtId)
    End If
  End Sub

  ''' <summary>
  ''' Returns True only when OK is clicked. Cancel or any other way of closing returns False.
  ''' </summary>
  Private Function ShowDeleteBox(isDelete As Boolean) As Boolean
    Dim dlg As New IxsaLix.Forms.DialogBox
    Dim btnsNorm() As Control = {dlg.Buttons.OK, dlg.Buttons.Cancel}
    Dim delSth As Boolean = False

    ' The message is built from two localised strings placed around the segment's name.
    dlg.ShowDialog(LngSelect.LocalisationDb.GetLng(686) & meSegmentList(meSgtId).Name & LngSelect.LocalisationDb.GetLng(687), "", btnsNorm, dlg.Images.Delete)
    If dlg.ClickedButton Is dlg.Buttons.OK Then
      delSth = True
    End If

    Return delSth
  End Function

End Class
