Imports BELTETO.Options

''' <summary>
''' The options dialog of 006: one tree node per page, and the chosen page drawn into the right-hand
''' panel.
''' </summary>
Public Class OptionDialogTests

    <Fact>
    Public Sub DialogOpensWithItsPagesAndShowsTheChosenOne()
        Using dlg As New OptionDialog()
            dlg.Show()
            Dim tree = CType(dlg.Controls.Find("tvOptionPages", True)(0), TreeView)
            Dim split = CType(dlg.Controls.Find("SplitContainer1", True)(0), SplitContainer)
            Assert.Equal(2, tree.Nodes.Count)

            ' The second page: five groups of network and download check boxes.
            tree.SelectedNode = tree.Nodes(1)
            Assert.Equal(5, split.Panel2.Controls.Find("TableLayoutPanel1", False)(0).Controls.Count)
            Assert.Single(split.Panel2.Controls.Find("CheckBox6", True))

            ' The overall page has no controls yet, so choosing it empties the panel.
            tree.SelectedNode = tree.Nodes(0)
            Assert.Equal(0, split.Panel2.Controls.Count)
        End Using
    End Sub

End Class
