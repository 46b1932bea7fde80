' Menu items that add the words selected in a WordControl to highlighting. AddToHLItem rebuilds
' its drop-down on refreshMenu. Each rebuild starts with one entry that has no group, followed by
' one AddToGroupItem for each synonym group in the default schema. Clicking an entry hands its
' group, or Nothing, to the word control with no truncation.
Option Explicit On

Imports System.Windows.Forms
Imports LngSelect


Imports BELTETO.TextHighlighting
Imports LngSelect.LocalisedControls
Imports DocDataDownload.DocDataDef

Public Class AddToGroupItem
  Inherits LngSelect.LocalisedControls.ToolStripMenuItem

  Protected m_wordControl As WordControl
  Protected m_group As SynonymGroup

  Public Sub New(ByVal wordControl As WordControl, ByVal group As SynonymGroup)
    m_wordControl = wordControl
    m_group = group
    ' A group entry shows the group's name and its highlight background colour. The no-group entry
    ' falls back to a localised caption and keeps the default colour.
    If m_group IsNot Nothing Then
      Text = m_group.Name
      BackColor = m_group.Style.BackColor.WindowsColor
    Else
      Text = LocalisationDb.GetLng(2459) 'LID2459    Add
    End If
  End Sub

  Protected Overrides Sub OnClick(e As System.EventArgs)
    m_wordControl.AddOrRemoveSelectedWordsToHL(m_group, WordControl.Truncation.none)
  End Sub
End Class


Public Class AddToHLItem
  Inherits LngSelect.LocalisedControls.ToolStripMenuItem

  Protected m_wordControl As WordControl
  Public Sub New(ByVal wordControl As WordControl)
    m_wordControl = wordControl
    Text = LocalisationDb.GetLng(2666) 'LID2666    Add to Highlighting
  End Sub
  Protected Overrides Sub OnClick(e As System.EventArgs)
    MyBase.OnClick(e)
  End Sub
  ''' <summary>
  ''' Clearing first keeps repeated calls from stacking duplicate entries. The no-group entry always
  ''' comes first, followed by the groups in the order the schema returns them.
  ''' </summary>
  Public Sub refreshMenu()
    DropDownItems.Clear()
    DropDownItems.Add(New AddToGroupItem(m_wordControl, Nothing))

    Dim groups() As SynonymGroup = Schema.Default.GetAllSynonymGroups()
    For i As Integer = 0 To groups.Length - 1
      DropDownItems.Add(New AddToGroupItem(m_wordControl, groups(i)))
    Next
  End Sub
End Class
