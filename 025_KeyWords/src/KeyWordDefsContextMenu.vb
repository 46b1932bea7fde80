' Builds the context menu for a word list bound to a WordControl. WordListContextMenuStrip creates
' its four items once in the constructor. The menu offers two stopword assignments, one for the
' project list and one for the global list, plus add-to-highlighting and edit-highlighting.
' CreateMenu must be called before showing the menu. It switches item visibility according to how
' many words are selected and their types, then rebuilds the highlighting drop-down.
Option Explicit On

Imports LngSelect.LocalisedControls
Imports DocDataDownload.DocDataDef
Imports System.Windows.Forms

Public Class AssignAsStopwordItem
  Inherits LngSelect.LocalisedControls.ToolStripMenuItem

  Protected m_wordControl As WordControl
  Protected m_project As Boolean

  ''' <summary>
  ''' The project flag picks both the caption and which stopword list the click targets. The strip
  ''' creates one item with True and one with False.
  ''' </summary>
  Public Sub New(ByVal wordC As WordControl, project As Boolean)
    m_wordControl = wordC
    m_project = project

    If project Then
      Text = LngSelect.LocalisationDb.GetLng(2674)
    Else
      Text = LngSelect.LocalisationDb.GetLng(2673)
    End If

  End Sub

  Protected Overrides Sub OnClick(e As System.EventArgs)
    m_wordControl.AddSelectedWordsToStopWord(m_project)
    MyBase.OnClick(e)
  End Sub

End Class

Public Class EditHLItem
  Inherits LngSelect.LocalisedControls.ToolStripMenuItem

  Protected m_wordControl As WordControl

  Public Sub New(ByVal wordControl As WordControl)
    m_wordControl = wordControl
    Text = LngSelect.LocalisationDb.GetLng(2433) 'LID2433    Edit Highlighting
  End Sub
  Protected Overrides Sub OnClick(e As System.EventArgs)
    m_wordControl.ShowEditSelectedHLItem()
  End Sub


  ''' <summary>
  ''' A synonym gets the single-item caption and a synonym group gets the group caption.
  ''' </summary>
  Public Sub refreshMenu(ByVal isSyn As Boolean)
    If (isSyn) Then
      Text = LngSelect.LocalisationDb.GetLng(2433) 'LID2433    Edit Highlighting
    Else
      Text = LngSelect.LocalisationDb.GetLng(2432) 'LID2432    Edit Highlighting Group
    End If

  End Sub

End Class


Public Class WordListContextMenuStrip
  Inherits ContextMenuStrip

  Protected m_assignAsStopwordItem, m_assignAsGStopwordItem As AssignAsStopwordItem
  Protected m_AddToHLItem As AddToHLItem
  Protected m_editHlItem As EditHLItem


  Public Sub New(ByVal wordControl As WordControl)
    Items.Clear()
    m_assignAsStopwordItem = New AssignAsStopwordItem(wordControl, True)
    m_assignAsGStopwordItem = New AssignAsStopwordItem(wordControl, False)
    m_AddToHLItem = New AddToHLItem(wordControl)
    m_editHlItem = New EditHLItem(wordControl)

    Items.Add(m_assignAsStopwordItem)
    Items.Add(m_assignAsGStopwordItem)
    Items.Add(m_AddToHLItem)
    Items.Add(m_editHlItem)

  End Sub

  ''' <summary>
  ''' An empty selection returns early, so the items keep whatever visibility the previous call
  ''' left. Editing is hidden unless exactly one synonym or synonym group is selected. The stopword
  ''' and add items show for one anonymous word or for several words of any type. A single item of
  ''' any other type hides all four.
  ''' </summary>
  Public Sub CreateMenu(ByVal wordControl As WordControl)
    If wordControl.SelectedItems.Count = 0 Then Return

    m_editHlItem.Visible = False
    If (wordControl.SelectedItems.Count = 1) Then
      If TypeOf wordControl.SelectedItems(0) Is WordAnonymous Then
        m_assignAsStopwordItem.Visible = True
        m_assignAsGStopwordItem.Visible = True
        m_AddToHLItem.Visible = True
      Else
        If TypeOf wordControl.SelectedItems(0) Is WordSynonymGroup Then
          m_editHlItem.Visible = True
          m_editHlItem.refreshMenu(False)
        ElseIf TypeOf wordControl.SelectedItems(0) Is WordSynonym Then
          m_editHlItem.Visible = True
          m_editHlItem.refreshMenu(True)
        End If
        m_assignAsStopwordItem.Visible = False
        m_assignAsGStopwordItem.Visible = False
        m_AddToHLItem.Visible = False
      End If
    End If

    If (wordControl.SelectedItems.Count > 1) Then
      m_assignAsStopwordItem.Visible = True
      m_assignAsGStopwordItem.Visible = True
      m_AddToHLItem.Visible = True
    End If


    ' Runs on every call, even when the add item is hidden, so the group list always matches the
    ' current schema.
    m_AddToHLItem.refreshMenu()
  End Sub

End Class
