Imports BELTETO.UO
Imports BELTETO.TextFormatting

''' <summary>
''' Drags the selected synonyms of a SynonymList as "Synonyms" (a List(Of Synonym), as the keyword
''' list drags words) and as comma-joined text. After a move they leave their group; the target
''' has taken copies.
''' </summary>
Public Class SynonymDragHandler
    Inherits DragHandler

    ''' <summary>
    ''' Only Synonym items among m_items are dragged. Their expressions are joined with commas, so
    ''' "valve*" and "pump" give "valve*,pump". If none of the items is a synonym, nothing is put
    ''' into data and effect stays as it came in.
    ''' </summary>
    Public Overrides Sub GetDragData(ByVal data As DataObject, ByRef effect As DragDropEffects)
        Dim syns As New List(Of Synonym)
        Dim text As String = ""
        For Each obj As Object In m_items
            Dim syn As Synonym = TryCast(obj, Synonym)
            If syn IsNot Nothing Then
                syns.Add(syn)
                text &= syn.Expression & ","
            End If
        Next
        If syns.Count = 0 Then
            Return
        End If
        data.SetData("Synonyms", syns)
        text = text.TrimEnd(","c)
        ' If every dragged expression is empty, as for a synonym made by CreateNewItem, text is
        ' "," and trims to "". In that case only the "Synonyms" format is set.
        If text.Length > 0 Then
            data.SetText(text)
        End If
        ' Both effects are offered, so the drop side picks between them with GetEffect.
        effect = DragDropEffects.Copy Or DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Only a plain Move takes the sources out of their groups; Copy or None leaves them as they
    ''' are. RemoveItem clears each synonym's group and passes the removal on to the schema.
    ''' </summary>
    Public Overrides Sub ProcessResult(ByVal effect As DragDropEffects)
        If effect <> DragDropEffects.Move Then
            Return
        End If
        For Each obj As Object In m_items
            Dim syn As Synonym = TryCast(obj, Synonym)
            ' A synonym may already have left its group while the drag ran, so its Group can be
            ' Nothing here.
            If syn IsNot Nothing AndAlso syn.Group IsNot Nothing Then
                syn.Group.RemoveItem(syn)
            End If
        Next
    End Sub
End Class

''' <summary>
''' Takes dropped "Synonyms" into its group as copies; with Ctrl held the drop copies, else it
''' moves. Synonyms of the group itself are not taken.
''' </summary>
Public Class SynonymDropHandler
    Inherits DropHandler

    ''' <summary>
    ''' This is the group that dropped copies join. When it is Nothing, every drop is refused.
    ''' </summary>
    Protected m_group As SynonymGroup

    Public Sub New(ByVal group As SynonymGroup)
        m_group = group
    End Sub

    ''' <summary>
    ''' With isDrop False this is only an over-test: it sets effect and returns whether the drop
    ''' would be taken, and changes nothing. If even one dragged synonym already belongs to this
    ''' group, the whole drop is refused.
    ''' </summary>
    Public Overrides Function HandleDrop(ByVal isDrop As Boolean, ByVal data As IDataObject, ByVal keystate As Integer, ByRef effect As DragDropEffects) As Boolean
        Dim syns As List(Of Synonym) = GetSynonyms(data)
        If m_group Is Nothing OrElse syns Is Nothing Then
            Return False
        End If
        For Each syn As Synonym In syns
            If syn.Group Is m_group Then
                Return False
            End If
        Next
        effect = GetEffect(keystate, effect)
        If isDrop Then
            For Each syn As Synonym In syns
                ' Copies join the group, not the dragged objects. After a Move, the drag side's
                ' ProcessResult removes the originals from their own groups.
                CopySynonym(syn, m_group)
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when there is no data, no "Synonyms" format, or the data is not a List(Of
    ''' Synonym).
    ''' </summary>
    Friend Shared Function GetSynonyms(ByVal data As IDataObject) As List(Of Synonym)
        If data Is Nothing OrElse Not data.GetDataPresent("Synonyms") Then
            Return Nothing
        End If
        Return TryCast(data.GetData("Synonyms"), List(Of Synonym))
    End Function

    ''' <summary>
    ''' Ctrl (key state 8) copies where the source allows it; otherwise a move is preferred.
    ''' </summary>
    Friend Shared Function GetEffect(ByVal keystate As Integer, ByVal allowed As DragDropEffects) As DragDropEffects
        ' Some cases: keystate 8 with Copy|Move allowed gives Copy; keystate 0 with Copy|Move
        ' gives Move; keystate 0 with only Copy allowed falls through to the last line and gives
        ' Copy; with neither allowed the result is None.
        If (keystate And 8) <> 0 AndAlso (allowed And DragDropEffects.Copy) <> 0 Then
            Return DragDropEffects.Copy
        End If
        If (allowed And DragDropEffects.Move) <> 0 Then
            Return DragDropEffects.Move
        End If
        Return allowed And DragDropEffects.Copy
    End Function

    ''' <summary>
    ''' The constructor adds the copy to the group, so the group and schema events fire first.
    ''' Priority and Visible are set after that and report again only if they differ from the
    ''' defaults. MarkWholeWord keeps the template value, and the style always comes from the target
    ''' group.
    ''' </summary>
    Friend Shared Function CopySynonym(ByVal syn As Synonym, ByVal group As SynonymGroup) As Synonym
        Dim copy As New Synonym(group, syn.Expression, syn.IsRegex)
        copy.Priority = syn.Priority
        copy.Visible = syn.Visible
        Return copy
    End Function
End Class

''' <summary>
''' Drags the selected groups of a SynonymGroupList as "SynonymGroups" (a List(Of SynonymGroup))
''' and as text. After a move they leave their schema; the target has taken copies.
''' </summary>
Public Class SynonymGroupDragHandler
    Inherits DragHandler

    ''' <summary>
    ''' Works like the synonym drag, but the text is the group names joined by commas.
    ''' </summary>
    Public Overrides Sub GetDragData(ByVal data As DataObject, ByRef effect As DragDropEffects)
        Dim groups As New List(Of SynonymGroup)
        Dim text As String = ""
        For Each obj As Object In m_items
            Dim grp As SynonymGroup = TryCast(obj, SynonymGroup)
            If grp IsNot Nothing Then
                groups.Add(grp)
                text &= grp.Name & ","
            End If
        Next
        If groups.Count = 0 Then
            Return
        End If
        data.SetData("SynonymGroups", groups)
        text = text.TrimEnd(","c)
        If text.Length > 0 Then
            data.SetText(text)
        End If
        effect = DragDropEffects.Copy Or DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Setting Schema to Nothing makes the group's old schema remove it. The group's synonyms stay
    ''' inside it.
    ''' </summary>
    Public Overrides Sub ProcessResult(ByVal effect As DragDropEffects)
        If effect <> DragDropEffects.Move Then
            Return
        End If
        For Each obj As Object In m_items
            Dim grp As SynonymGroup = TryCast(obj, SynonymGroup)
            If grp IsNot Nothing AndAlso grp.Schema IsNot Nothing Then
                grp.Schema = Nothing
            End If
        Next
    End Sub
End Class

''' <summary>
''' Takes dropped "SynonymGroups" of another schema into its schema as copies, and dropped
''' "Synonyms" (words of the keyword list) as a new group named after the first of them.
''' </summary>
Public Class SynonymGroupDropHandler
    Inherits DropHandler

    ''' <summary>
    ''' This is the schema that dropped groups, or new groups made from dropped synonyms, join.
    ''' </summary>
    Protected m_schema As Schema

    Public Sub New(ByVal schema As Schema)
        m_schema = schema
    End Sub

    ''' <summary>
    ''' "SynonymGroups" is checked first. When that format holds a list, the "Synonyms" branch is
    ''' never reached, even if the data carries both formats.
    ''' </summary>
    Public Overrides Function HandleDrop(ByVal isDrop As Boolean, ByVal data As IDataObject, ByVal keystate As Integer, ByRef effect As DragDropEffects) As Boolean
        If m_schema Is Nothing OrElse data Is Nothing Then
            Return False
        End If
        Dim groups As List(Of SynonymGroup) = Nothing
        If data.GetDataPresent("SynonymGroups") Then
            groups = TryCast(data.GetData("SynonymGroups"), List(Of SynonymGroup))
        End If
        If groups IsNot Nothing Then
            For Each grp As SynonymGroup In groups
                If grp.Schema Is m_schema Then
                    Return False
                End If
            Next
            effect = SynonymDropHandler.GetEffect(keystate, effect)
            If isDrop Then
                For Each grp As SynonymGroup In groups
                    ' The public constructor first gives the copy a template style, which can use
                    ' up random colours. The next line then replaces it with a copy of the source
                    ' style. The group's Visible flag is not copied.
                    Dim copy As New SynonymGroup(m_schema, grp.Name)
                    copy.Style = CopyStyle(grp.Style)
                    ' GetSynonyms returns an array snapshot, so adding copies elsewhere cannot
                    ' disturb this loop.
                    For Each syn As Synonym In grp.GetSynonyms()
                        SynonymDropHandler.CopySynonym(syn, copy)
                    Next
                Next
            End If
            Return True
        End If

        ' Synonyms are taken here from any group, including groups of this schema; only groups of
        ' this schema are refused.
        Dim syns As List(Of Synonym) = SynonymDropHandler.GetSynonyms(data)
        If syns Is Nothing OrElse syns.Count = 0 Then
            Return False
        End If
        effect = SynonymDropHandler.GetEffect(keystate, effect)
        If isDrop Then
            ' Stars at both ends are trimmed for the name, so "*valve*" names the new group
            ' "valve". The group keeps its template style.
            Dim newGroup As New SynonymGroup(m_schema, syns(0).Expression.Trim("*"c))
            For Each syn As Synonym In syns
                SynonymDropHandler.CopySynonym(syn, newGroup)
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds a new FormatStyle with new FormatColor objects, so the two groups' styles share no
    ''' objects. Properties not listed here keep FormatStyle's defaults.
    ''' </summary>
    Protected Shared Function CopyStyle(ByVal style As FormatStyle) As FormatStyle
        Dim copy As New FormatStyle()
        copy.Bold = style.Bold
        copy.Italic = style.Italic
        copy.Underlined = style.Underlined
        copy.StrikeOut = style.StrikeOut
        copy.FontName = style.FontName
        copy.Height = style.Height
        copy.LineSpace = style.LineSpace
        copy.ForeColor = New FormatColor(style.ForeColor.R, style.ForeColor.G, style.ForeColor.B)
        copy.BackColor = New FormatColor(style.BackColor.R, style.BackColor.G, style.BackColor.B)
        Return copy
    End Function
End Class
