Imports System.Text
Imports System.IO
Imports SipServerComm
Imports LngSelect
Imports IxsaLix.Diagnostics
Imports IxsaLix.Util

''' <summary>
''' Lists the links attached to one document in a grid, previews the chosen link in an embedded web
''' browser, and lets the user add, modify, delete and open links. GetInstance hands out one shared
''' form, and callers then call ShowLinks with a document id. ShowLinks stores that id in gDocId, so
''' RefreshLinkList and the add and modify dialogs all work on that document. Each row carries extra
''' columns whose names start with "n_" (link id, href, doc id), which the handlers read back. These
''' columns are left out of the column menu and the saved layout. Column order, column visibility,
''' window size and splitter position are written to ServerUserOptions on closing and restored by
''' the constructor and the Load handler.
''' </summary>
Public Class FormDocumentLinkBrowser

    ''' <summary>
    ''' Raised after the add and delete handlers with the current document id and the grid's row
    ''' count at that moment, including when the add dialog was cancelled or the delete was
    ''' declined; the modify handler never raises it.
    ''' </summary>
    Public Event LinkListChanged(ByVal docId As Long, ByVal cnt As Integer)
    ''' <summary>
    ''' The shared form returned by GetInstance; it is reset to Nothing only when the form closes
    ''' for a reason other than the user closing it, because a user close merely hides it.
    ''' </summary>
    Private Shared instance As FormDocumentLinkBrowser = Nothing
    Private gUserId As Integer
    ''' <summary>
    ''' Document whose links are shown; it is 0 until ShowLinks is first called and is used by
    ''' RefreshLinkList and the add, delete and event-raising handlers.
    ''' </summary>
    Private gDocId As Integer
    ''' <summary>
    ''' Holds the persisted "dlb_" layout keys; values written here reach the server only through
    ''' Upload in FormClosing.
    ''' </summary>
    Private options As ServerUserOptions

    ''' <summary>
    ''' Reached only through GetInstance; it sets all captions from the localisation table and then
    ''' restores the saved column order and visibility while building the column-visibility menu.
    ''' </summary>
    Private Sub New(ByVal userId As Integer, ByVal opt As ServerUserOptions)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        gUserId = userId
        DocumentLinkEditor.Default.UserId = userId
        options = opt

        mitFile.Text = LocalisationDb.GetLng(327)
        mitHelp.Text = LocalisationDb.GetLng(2511)

        mitAdd.Text = LocalisationDb.GetLng(209)
        mitModify.Text = LocalisationDb.GetLng(84)
        mitDelete.Text = LocalisationDb.GetLng(106)
        mitExit.Text = LocalisationDb.GetLng(5)

        mitDocuments.Text = LocalisationDb.GetLng(2638)
        mitAddDocumentLink.Text = LocalisationDb.GetLng(2639)
        tsbAdd.Text = LocalisationDb.GetLng(209)
        tsbModify.Text = LocalisationDb.GetLng(84)
        tsbDelete.Text = LocalisationDb.GetLng(106)

        tsbAdd.Text = LocalisationDb.GetLng(209)
        tsbAddDocumentLink.Text = LocalisationDb.GetLng(2639)
        DocumentLinkList.Columns("ccdocnokd").HeaderText = LocalisationDb.GetLng(2424)
        DocumentLinkList.Columns("title").HeaderText = LocalisationDb.GetLng(73)
        DocumentLinkList.Columns("addedby").HeaderText = LocalisationDb.GetLng(2642)
        DocumentLinkList.Columns("addedon").HeaderText = LocalisationDb.GetLng(2643)
        DocumentLinkList.Columns("modifiedby").HeaderText = LocalisationDb.GetLng(2688)
        DocumentLinkList.Columns("modifiedon").HeaderText = LocalisationDb.GetLng(2689)
        DocumentLinkList.Columns("Info").HeaderText = LocalisationDb.GetLng(5093)

        ctmVisibleColumns.Items("ctmVisibleColumnsTitle").Text = LocalisationDb.GetLng(2687)

        ctmOpen.Text = LocalisationDb.GetLng(13)
        ctmOpenWithDefault.Text = LocalisationDb.GetLng(2650)
        ctmModify.Text = LocalisationDb.GetLng(84)
        ctmDelete.Text = LocalisationDb.GetLng(106)

        ' Keeps script error dialogs from pages loaded into the preview browser from interrupting
        ' the user.
        DocumentLinkBrowser.ScriptErrorsSuppressed = True
        lblOpenDocument.Text = LocalisationDb.GetLng(2641)

        Me.Text = LocalisationDb.GetLng(2651)

        'get last build sorting order 
        Dim sColumns As String = options.ValStr("dlb_ColumnsOrder")
        ' Empty arrays make the Length check below skip restoring, so with no saved order every
        ' column keeps its designer position and visibility.
        Dim aColumns() As String = New String() {}
        Dim aVisibleColumns() As String = New String() {}
        If Not String.IsNullOrEmpty(sColumns) Then
            ' The saved strings come from FormClosing, one ";"-terminated entry per non-"n_"
            ' column, so "0;2;1;" splits into "0", "2", "1" and a trailing "". They are indexed by
            ' col.Index, which lines up with the saved position only while the non-"n_" columns
            ' come before the "n_" ones in the collection.
            aColumns = sColumns.Split(";")
            ' Read only when an order was saved; a missing or shorter visibility list makes the
            ' lookup below throw, which is caught and reported for that column alone.
            aVisibleColumns = options.ValStr("dlb_VisibleColumns").Split(";")
        End If
        For Each col As DataGridViewColumn In DocumentLinkList.Columns
            ' Columns named "n_..." hold internal values and get neither restored layout nor a
            ' menu entry.
            If Not col.Name.StartsWith("n_") Then
                If aColumns.Length > 0 Then
                Try
                    ' A parse failure or missing entry is reported and the column keeps its
                    ' current position; the loop continues with the remaining columns.
                    col.DisplayIndex = Integer.Parse(aColumns(col.Index))
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
                Try
                    col.Visible = Boolean.Parse(aVisibleColumns(col.Index))
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
                End If
                ' The image column gets its menu caption from the localisation table rather than
                ' from its header text.
                If col.Name = "docimg" Then
                    ctmVisibleColumns.Items.Add(LocalisationDb.GetLng(2690))
                Else
                    ctmVisibleColumns.Items.Add(col.HeaderText)
                End If
                ' The entry just added is the last item; its Tag keeps the column name that
                ' ctmVisibleColumns_ItemClicked uses to find the column, and Checked mirrors the
                ' restored visibility.
                Dim menuItem As ToolStripMenuItem = CType(ctmVisibleColumns.Items(ctmVisibleColumns.Items.Count - 1), ToolStripMenuItem)
                menuItem.Tag = col.Name
                menuItem.Checked = col.Visible
            End If
        Next

    End Sub

    ''' <summary>
    ''' Creates the form on first call only; later calls return the existing form and ignore userId
    ''' and opt. After a non-user close clears the instance, the next call builds a fresh form with
    ''' the arguments given then.
    ''' </summary>
    Public Shared Function GetInstance(ByVal userId As Integer, ByVal opt As ServerUserOptions) As FormDocumentLinkBrowser
        If instance Is Nothing Then
            instance = New FormDocumentLinkBrowser(userId, opt)
        End If
        Return instance
    End Function


    ''' <summary>
    ''' Bound both to the Help menu item and to the form's HelpRequested event.
    ''' </summary>
    Private Sub mitHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mitHelp.Click, Me.HelpRequested
        Try
            HelpLink.OpenHelp("G_Lnk_Help_DocLnk_")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the URL to Process.Start so the system's registered handler opens it; any failure is
    ''' reported and shown in a message box.
    ''' </summary>
    Private Sub NavigateURL(ByVal inUrl As String)
        Try
            Diagnostics.Process.Start(inUrl)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mitExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch. Values are added in column order: image, ccdocnokd, title,
    ''' info, creator name, creation date, modifier name, modification date, then link id, href and
    ''' doc id. A failing GetCCDocnoKD leaves that cell empty instead of dropping the row; other
    ''' exceptions propagate to ShowLinks or RefreshLinkList.
    ''' </summary>
    Private Sub FillLinkList(ByVal links() As DocumentLink)
        DocumentLinkList.Rows.Clear()

        Dim ccdocnokd As String
        For Each link As DocumentLink In links
            ccdocnokd = Nothing
            Try
                ccdocnokd = link.GetCCDocnoKD()
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
            DocumentLinkList.Rows.Add(New Object() {DocumentLinkBrowserFunctions.GetLinkImage(link.Link), _
                            ccdocnokd, _
                            link.Title, _
                            link.Info, _
                            link.GetCreatorUser().PreName & " " & link.GetCreatorUser().LastName, _
                            link.CreationDate, _
                            link.GetLastModUser().PreName & " " & link.GetLastModUser().LastName, _
                            link.LastModDate, _
                            link.LinkId, _
                            link.Link, _
                            link.DocId})
        Next

        ' Newest links come first, replacing any sort order the user had chosen before the
        ' refresh.
        DocumentLinkList.Sort(DocumentLinkList.Columns("addedon"), System.ComponentModel.ListSortDirection.Descending)

        'deselect the DocumentLink rows
        For Each row As DataGridViewRow In DocumentLinkList.Rows
            ' Leaves no row preselected, so the modify, delete and open handlers, which all
            ' require exactly one selected row, do nothing until the user picks a row.
            row.Selected = False
        Next

    End Sub

    ''' <summary>
    ''' gDocId is stored before loading, so even if loading fails, later refreshes and add dialogs
    ''' target the new document; the preview is blanked so the previous document's link no longer
    ''' shows.
    ''' </summary>
    Public Sub ShowLinks(ByVal docId As Integer)
        Try
            gDocId = docId
            DocumentLinkBrowser.DocumentText = ""
            Dim links() As DocumentLink = DocumentLinkBrowserFunctions.GetAllLinksForDocument(docId)
            FillLinkList(links)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the links of gDocId; the add, modify and delete handlers call it after a dialog
    ''' returns OK or a delete is confirmed.
    ''' </summary>
    Public Sub RefreshLinkList()
        Try
            DocumentLinkBrowser.DocumentText = ""
            Dim links() As DocumentLink = DocumentLinkBrowserFunctions.GetAllLinksForDocument(gDocId)
            FillLinkList(links)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Layout is saved on every close path, hide or real close. Each non-"n_" column appends its
    ''' DisplayIndex and Visible followed by ";", e.g. "0;2;1;" and "True;False;True;", which the
    ''' constructor parses back with Integer.Parse and Boolean.Parse.
    ''' </summary>
    Private Sub FormDocuments_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        options.ValNum("dlb_Width") = Me.Width
        options.ValNum("dlb_Height") = Me.Height
        options.ValNum("dlb_SplitterDist") = SplitContainer1.SplitterDistance
        Dim sVisibleColumns As New Text.StringBuilder
        Dim sColumns As New Text.StringBuilder
        For Each col As DataGridViewColumn In DocumentLinkList.Columns
            If Not col.Name.StartsWith("n_") Then
                sColumns.Append(col.DisplayIndex & ";")
                sVisibleColumns.Append(col.Visible & ";")
            End If
        Next
        options.ValStr("dlb_ColumnsOrder") = sColumns.ToString
        options.ValStr("dlb_VisibleColumns") = sVisibleColumns.ToString

        options.Upload()

        ' A user close is cancelled and the form only hidden, so the shared instance and its
        ' document stay alive; any other close lets the form go and clears instance so GetInstance
        ' builds a new one.
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        Else
            instance = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Shared by the split button's main part, the toolbar item and both menu items; the list is
    ''' refreshed only on OK, but LinkListChanged is raised either way.
    ''' </summary>
    Private Sub tsbAddLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbAdd.ButtonClick, tsbAddDocumentLink.Click, mitAdd.Click, mitAddDocumentLink.Click
        Dim f As New FormAddDocumentLink(gUserId, gDocId)
        If f.ShowDialog() = DialogResult.OK Then
            RefreshLinkList()
        End If
        RaiseEvent LinkListChanged(gDocId, DocumentLinkList.Rows.Count)
    End Sub

    ''' <summary>
    ''' Same flow as adding a document link, but opens the patent link dialog.
    ''' </summary>
    Private Sub tsbAddPatentLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbAddPatentLink.Click, mitAddPatentLink.Click
        Dim f As New FormAddPatentLink(gUserId, gDocId)
        If f.ShowDialog() = DialogResult.OK Then
            RefreshLinkList()
        End If
        RaiseEvent LinkListChanged(gDocId, DocumentLinkList.Rows.Count)
    End Sub

    Private Sub tsbModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbModify.Click, mitModify.Click, ctmModify.Click
        If DocumentLinkList.SelectedRows.Count = 1 Then
            ' Cell values are Object and are converted implicitly to Integer and String here.
            Dim linkid As Integer = DocumentLinkList.SelectedRows(0).Cells("n_linkid").Value
            Dim title As String = DocumentLinkList.SelectedRows(0).Cells("title").Value
            Dim href As String = DocumentLinkList.SelectedRows(0).Cells("n_href").Value
            Dim docid As Integer = DocumentLinkList.SelectedRows(0).Cells("n_docid").Value
            Dim linkInfo As String = DocumentLinkList.SelectedRows(0).Cells("Info").Value
            If DocumentLinkList.SelectedRows(0).Cells("n_href").Value.ToString.StartsWith("patent://") Then
                Dim f As New FormModifyPatentLink(gUserId, docid, linkid, href, linkInfo)
                If f.ShowDialog() = DialogResult.OK Then
                    RefreshLinkList()
                End If
            Else
                Dim f As New FormModifyDocumentLink(gUserId, docid, linkid, title, href, linkInfo)
                If f.ShowDialog() = DialogResult.OK Then
                    RefreshLinkList()
                End If
            End If
        End If
    End Sub

    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click, mitDelete.Click, ctmDelete.Click
        If DocumentLinkList.SelectedRows.Count = 1 Then
            ' Deletes by the hidden link id only after the user answers Yes; LinkListChanged is
            ' raised afterwards whether or not anything was deleted.
            If MessageBox.Show(LocalisationDb.GetLng(2649), LocalisationDb.GetLng(2648), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim linkid As Integer = DocumentLinkList.SelectedRows(0).Cells("n_linkid").Value
                DocumentLinkBrowserFunctions.DeleteLink(linkid)
                RefreshLinkList()
            End If
            RaiseEvent LinkListChanged(gDocId, DocumentLinkList.Rows.Count)
        End If
    End Sub

    Private Sub DocumentList_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DocumentLinkList.CellDoubleClick
        ' RowIndex -1 is the header row, so double clicks on headers do not open anything.
        If e.RowIndex <> -1 Then
            OpenDocument(e.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Any click on a data row selects it; a right click then shows the link context menu at the
    ''' click point, converted from cell coordinates to grid coordinates.
    ''' </summary>
    Private Sub DocumentLinkList_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DocumentLinkList.CellMouseClick
        If e.RowIndex <> -1 Then DocumentLinkList.Rows(e.RowIndex).Selected = True

        If e.RowIndex <> -1 AndAlso e.Button = MouseButtons.Right Then
            'get x offset for contextmenu
            Dim xOffset As Integer
            ' X offset is the summed width of visible columns displayed left of the clicked one,
            ' e.g. display index 2 with visible columns of widths 40 and 120 before it gives 160,
            ' added to e.X, which is relative to the cell.
            Dim currentDisplayIndex As Integer = DocumentLinkList.Columns(e.ColumnIndex).DisplayIndex
            For Each col As DataGridViewColumn In DocumentLinkList.Columns
                If col.DisplayIndex < currentDisplayIndex AndAlso col.Visible = True Then
                    xOffset += col.Width
                End If
            Next
            'add header height
            Dim yOffset As Integer = DocumentLinkList.ColumnHeadersHeight
            'add rowheight of each row before the selected one
            For i As Integer = 0 To e.RowIndex - 1
                yOffset += DocumentLinkList.Rows(i).Height
            Next
            ' The y position adds the header height and the heights of all rows above, then
            ' subtracts the vertical scroll offset so rows scrolled out of view are not counted.
            ctmLinkList.Show(DocumentLinkList, e.X + xOffset, e.Y + yOffset - DocumentLinkList.VerticalScrollingOffset)
        End If
    End Sub

    ''' <summary>
    ''' Modify and delete are enabled together in the menu, context menu and toolbar only when
    ''' exactly one row is selected.
    ''' </summary>
    Private Sub DocumentLinkList_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocumentLinkList.SelectionChanged
        If DocumentLinkList.SelectedRows.Count <> 1 Then
            mitModify.Enabled = False
            mitDelete.Enabled = False
            ctmModify.Enabled = False
            ctmDelete.Enabled = False
            tsbModify.Enabled = False
            tsbDelete.Enabled = False
        Else
            mitModify.Enabled = True
            mitDelete.Enabled = True
            ctmModify.Enabled = True
            ctmDelete.Enabled = True
            tsbModify.Enabled = True
            tsbDelete.Enabled = True
        End If
    End Sub

    Private Sub ctmOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctmOpen.Click
        If DocumentLinkList.SelectedRows.Count = 1 Then
            OpenDocument(DocumentLinkList.SelectedRows(0).Index)
        End If
    End Sub

    Private Sub ctmOpenWithDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctmOpenWithDefault.Click
        If DocumentLinkList.SelectedRows.Count = 1 Then
            OpenDocumentExternal(DocumentLinkList.SelectedRows(0).Index)
        End If
    End Sub


    Private Sub OpenDocument(ByVal index As Integer)
        For i As Integer = 0 To (DocumentLinkList.Rows.Count - 1)
            DocumentLinkList.Rows(i).DefaultCellStyle.BackColor = Color.FromKnownColor(KnownColor.Window)
        Next
        DocumentLinkList.Rows(index).DefaultCellStyle.BackColor = Color.FromKnownColor(KnownColor.LightGreen)
        Application.DoEvents()

        Dim href As String = DocumentLinkList.Rows(index).Cells("n_href").Value
        Try
            If href.StartsWith("patent://") Then
                ' Placeholder text shown while the page loads; Navigate replaces it once the
                ' target arrives.
                DocumentLinkBrowser.DocumentText = "<p style=""text-align:center;font-family:Verdana;"">" & LocalisationDb.GetLng(2652) & "</P>"
                Application.DoEvents()
                Dim PatentCon As New PatentLink()
                DocumentLinkBrowser.Navigate(PatentCon.GetPatentUrl(href))
            ElseIf href.ToString.StartsWith("mailto:") Then
                DocumentLinkBrowser.DocumentText = "<p style=""text-align:center;font-family:Verdana;"">" & LocalisationDb.GetLng(2653) & "</P>"
                Application.DoEvents()
                Process.Start(href)
            Else
                Dim u As Uri = New Uri(href)
                If u.IsFile Then
                    If File.Exists(u.LocalPath) Then
                        DocumentLinkBrowser.DocumentText = "<p style=""text-align:center;font-family:Verdana;"">" & LocalisationDb.GetLng(2652) & "</P>"
                        Application.DoEvents()
                        DocumentLinkBrowser.Navigate(href)
                    Else
                        ' The message is made of two localised strings with the href in double
                        ' quotes between them.
                        DocumentLinkBrowser.DocumentText = "<p style=""text-align:center;font-family:Verdana;"">" & LocalisationDb.GetLng(2693) & """" & href & """" & LocalisationDb.GetLng(2692) & "</P>"
                        Application.DoEvents()
                    End If
                Else
                    DocumentLinkBrowser.DocumentText = "<p style=""text-align:center;font-family:Verdana;"">" & LocalisationDb.GetLng(2652) & "</P>"
                    Application.DoEvents()
                    DocumentLinkBrowser.Navigate(href)
                End If
            End If


        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            DocumentLinkBrowser.DocumentText = "<p style=""text-align:center;font-family:Verdana;"">" & ex.Message & "</P>"
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Same patent resolution as the preview, but the final URL goes to Process.Start so the
    ''' system's default program opens it; errors appear in a message box instead of the preview.
    ''' </summary>
    Private Sub OpenDocumentExternal(ByVal index As Integer)
        Try
            Dim href As String = DocumentLinkList.Rows(index).Cells("n_href").Value
            If href.StartsWith("patent://") Then
                Dim PatentCon As New PatentLink()
                href = PatentCon.GetPatentUrl(href)
            End If
            Process.Start(href)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MessageBox.Show(ex.Message, LocalisationDb.GetLng(2691), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub DocumentLinkList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DocumentLinkList.KeyDown
        ' Enter opens the selected link; SuppressKeyPress keeps the grid from also handling Enter
        ' by moving to the next row.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            If DocumentLinkList.SelectedRows.Count = 1 Then
                OpenDocument(DocumentLinkList.SelectedRows(0).Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A right click on a header shows the column-visibility menu under that header; the x offset
    ''' is computed as for rows, and e.Y needs no row offset because headers sit at the top of the
    ''' grid.
    ''' </summary>
    Private Sub DocumentLinkList_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DocumentLinkList.ColumnHeaderMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            'get x offset for contextmenu
            Dim xOffset As Integer
            Dim currentDisplayIndex As Integer = DocumentLinkList.Columns(e.ColumnIndex).DisplayIndex
            For Each col As DataGridViewColumn In DocumentLinkList.Columns
                If col.DisplayIndex < currentDisplayIndex AndAlso col.Visible = True Then
                    xOffset += col.Width
                End If
            Next
            ctmVisibleColumns.Show(DocumentLinkList, e.X + xOffset, e.Y)
        End If
    End Sub

    Private Sub ctmVisibleColumns_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ctmVisibleColumns.ItemClicked
        ' The title and separator entries are not tied to a column; any other entry toggles its
        ' check mark and the visibility of the column named in its Tag.
        If e.ClickedItem.Name <> "ctmVisibleColumnsTitle" And e.ClickedItem.Name <> "ctmVisibleColumnsSeparator" Then
            Dim menuItem As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)
            menuItem.Checked = Not menuItem.Checked
            DocumentLinkList.Columns.Item(menuItem.Tag).Visible = menuItem.Checked
        End If
    End Sub

    ''' <summary>
    ''' Restores the saved size only when both width and height are nonzero, and the splitter
    ''' position only when it is nonzero, so a zero value counts as not saved.
    ''' </summary>
    Private Sub FormDocumentLinkBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim iWidth As Integer = options.ValNum("dlb_Width")
        Dim iHeight As Integer = options.ValNum("dlb_Height")
        If iWidth <> 0 And iHeight <> 0 Then
            Width = iWidth
            Height = iHeight
        End If
        Dim iSplitterPos As Integer = options.ValNum("dlb_SplitterDist")
        If iSplitterPos <> 0 Then
            SplitContainer1.SplitterDistance = iSplitterPos
        End If
    End Sub
End Class
