Imports BELTETO.TextFormatting
Imports BELTETO.TextHighlighting

''' <summary>
''' 046: the synonyms of a schema highlighted in a text, its RTF and the RTF box; the synonym list
''' and the synonym group dialog.
''' </summary>
Public Class TextHighlightingTests

    ''' <summary>
    ''' Offsets in this text are zero-based: "valve" starts at 4, "Valves" at 18, "cock" at 28 and
    ''' "cocks" at 37, which are the section starts expected in the first test.
    ''' </summary>
    Private Const Text As String = "The valve and the Valves, a cock and cocks."

    <Fact>
    Public Sub SynonymsAreHighlightedInTheTextAndItsRtf()
        Dim sch As New Schema()
        Dim grp As New SynonymGroup(sch, "Valves")
        grp.Style.BackColor = New FormatColor("#FFFF00")
        ' The last constructor argument is False here and True for "cocks?", and the two patterns
        ' between them are expected to hit all four words of the text.
        Dim valve As New Synonym(grp, "valve*", False)
        Dim cock As New Synonym(grp, "cocks?", True)

        Dim sft As New SearchFormattedText()
        sft.HlSchema = sch
        sft.Text = Text
        sft.SearchIfNeeded()
        ' The starts are sorted before comparing, so the test does not depend on the order in
        ' which GetSections returns them.
        Assert.Equal({4, 18, 28, 37}, sft.GetSections().Select(Function(s) s.Start).OrderBy(Function(s) s).ToArray())
        ' The group count is 4, the sum of both synonyms' hits: two for valve and two for cock.
        Assert.Equal(4, sft.GetCount(grp))
        Assert.Equal(6, sft.GetScore(valve, 3))
        Assert.Equal(1, sft.GetVersionsFor(cock)("cocks"))
        ' In the expected RTF fragment, highlight and formatting are switched back with
        ' \highlight0, \fs18 and \b0 straight after the word, so the text between hits stays
        ' plain.
        Assert.Contains("The \highlight3\fs24\b valve\highlight0\fs18\b0  and", sft.GetRtf())

        Using box As New ShRtfBox()
            Dim formatted As Integer = 0
            AddHandler box.TextFormatted, Sub() formatted += 1
            box.FormattedText = sft
            Assert.Equal(Text, box.Text.TrimEnd())
            box.HighlightingEnabled = False
            ' The count is 2 because assigning FormattedText and switching highlighting off each
            ' raise TextFormatted once.
            Assert.Equal(2, formatted)

            ' A new synonym of the default schema makes the box search its text again.
            sft.HlSchema = Schema.Default
            ' The group is created on the shared Schema.Default, which the formatted text now
            ' uses, so the new synonym reaches the box through that schema.
            Dim grp2 As New SynonymGroup(Schema.Default, "Cocks")
            Dim changed As Boolean = False
            AddHandler box.SomethingChanged, Sub() changed = True
            Dim syn As New Synonym(grp2, "cock", False)
            Assert.True(changed)
            Assert.Equal(1, sft.GetCount(syn))
            ' The group is detached from Schema.Default at the end, because the default schema is
            ' shared and the "Cocks" group would otherwise stay in it for later tests.
            grp2.Schema = Nothing
        End Using
    End Sub

    <Fact>
    Public Sub InvalidRegularExpressionLeavesTheOtherHighlights()
        Dim sch As New Schema()
        Dim grp As New SynonymGroup(sch, "Valves")
        Dim valve As New Synonym(grp, "valve", False)
        Dim broken As New Synonym(grp, "cock(", True)
        Dim empty As New Synonym(grp, "", False)

        Dim sft As New SearchFormattedText()
        sft.HlSchema = sch
        sft.Text = Text
        sft.SearchIfNeeded()
        ' Neither the unparsable pattern "cock(" nor the empty synonym adds a section, so only one
        ' section remains.
        Assert.Equal(1, sft.GetSections().Length)
        Assert.Equal(0, sft.GetCount(broken))
    End Sub

    ''' <summary>
    ''' The subclass exposes the protected OnColumnClick and OnDragDrop, so tests can drive sorting
    ''' and dropping without mouse input.
    ''' </summary>
    Private Class TestSynonymList
        Inherits SynonymList

        Public Sub ClickColumn(ByVal column As Integer)
            OnColumnClick(New ColumnClickEventArgs(column))
        End Sub

        Public Function Drop(ByVal data As IDataObject, ByVal keyState As Integer) As DragDropEffects
            ' Copy and Move are both allowed, keyState 0 means no modifier keys, and Effect starts
            ' as None, so the value returned is whatever the list's drop handling set.
            Dim e As New DragEventArgs(data, keyState, 0, 0, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
            OnDragDrop(e)
            Return e.Effect
        End Function
    End Class

    <Fact>
    Public Sub SynonymListShowsSortsAndTakesDraggedSynonyms()
        Dim sch As New Schema()
        Dim source As New SynonymGroup(sch, "A")
        Dim target As New SynonymGroup(sch, "B")
        Dim pump As New Synonym(source, "pump", False)
        Dim valve As New Synonym(source, "valve", False)
        Dim cock As New Synonym(source, "cock", False)

        Using form As New Form(), srcList As New TestSynonymList(), dstList As New TestSynonymList()
            srcList.List = source
            dstList.List = target
            form.Controls.Add(srcList)
            form.Controls.Add(dstList)
            form.Show()
            Assert.Equal({"pump", "valve", "cock"}, Texts(srcList))
            Assert.Equal("15", srcList.Items(0).SubItems(1).Text)

            ' The first click on column 0 sorts ascending; the second click on the same column
            ' reverses to descending.
            srcList.ClickColumn(0)
            Assert.Equal({"cock", "pump", "valve"}, Texts(srcList))
            srcList.ClickColumn(0)
            Assert.Equal({"valve", "pump", "cock"}, Texts(srcList))

            ' Drag "valve" into the other group: the drop takes a copy, the move removes it here.
            Dim drag As New SynonymDragHandler()
            drag.AddItem(valve)
            Dim data As New DataObject()
            Dim effect As DragDropEffects
            ' GetDragData fills the data object that is then handed to the target list's drop.
            drag.GetDragData(data, effect)
            Dim result As DragDropEffects = dstList.Drop(data, 0)
            ' ProcessResult takes the Move effect returned by the drop and removes valve from the
            ' source group.
            drag.ProcessResult(result)
            Assert.Equal(DragDropEffects.Move, result)
            Assert.Equal({"valve"}, Texts(dstList))
            Assert.Equal({"pump", "cock"}, Texts(srcList))

            ' Synonyms of the group itself are not taken.
            drag = New SynonymDragHandler()
            drag.AddItem(pump)
            data = New DataObject()
            drag.GetDragData(data, effect)
            ' A drop of a synonym onto the group it already belongs to returns None.
            Assert.Equal(DragDropEffects.None, srcList.Drop(data, 0))
        End Using
    End Sub

    <Fact>
    Public Sub SynonymGroupDialogShowsTheGroupAndTakesItsNameOnOk()
        Dim sch As New Schema()
        Dim grp As New SynonymGroup(sch, "Valves")
        Dim syn As New Synonym(grp, "valve*", False)
        Dim renamed As SynonymGroup = Nothing
        AddHandler sch.SynonymGroupNameChanged, Sub(g) renamed = g

        ' With False the call returns while the dialog stays open. The dialog is then looked up in
        ' Application.OpenForms, where Single fails unless exactly one is open.
        grp.ShowDialog(False)
        Dim dlg As SynonymGroupDialog = Application.OpenForms.OfType(Of SynonymGroupDialog)().Single()
        Assert.Equal("Valves", Find(dlg, "txtSynGrpName").Text)
        Assert.Equal({"valve*"}, Texts(CType(Find(dlg, "SynonymList1"), ListView)))

        ' The edits reach the group only after cmdOk is clicked; the assertions after the click
        ' check the name, the rename event and the italic style.
        Find(dlg, "txtSynGrpName").Text = "Valve group"
        CType(Find(dlg, "cbItalic"), CheckBox).Checked = True
        CType(Find(dlg, "cmdOk"), Button).PerformClick()
        Assert.Equal("Valve group", grp.Name)
        Assert.Same(grp, renamed)
        Assert.True(grp.Style.Italic)
    End Sub

End Class
