''' <summary>
''' The highlighting dialog of a schema: its synonym groups in a SynonymGroupList. A double click
''' edits a group, a click on a colour cell changes that colour, the context menu adds, renames and
''' deletes groups, and words dropped on the list become a new group.
''' </summary>
Public Class SchemaDialog
    Inherits IxsaLix.Forms.SipSimpleForm

    Protected m_groupList As SynonymGroupList

    Public Sub New(ByVal schema As Schema)
        m_groupList = New SynonymGroupList()
        m_groupList.Dock = DockStyle.Fill
        m_groupList.List = schema
        Controls.Add(m_groupList)
        Text = "Highlighting - " & schema.Name
        ClientSize = New Size(320, 300)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
    End Sub
End Class
