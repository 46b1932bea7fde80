' Handles the document comment, the additional fields, the document-number menu and the
' translation request for the patent view form. Pending edits are tracked in meDocCmtChanged and
' meAddFldChanged. The save button persists them directly, while CheckDocCmtChange first asks in a
' dialog whether to keep a changed comment. The chosen comment status comes from whichever checked
' button in pnlDocCmtButtons carries a numeric name. Translation requests go through a language
' dialog to meViewHandler, and a loading indicator stays visible until SetTranslationStatus hides
' it, possibly from another thread.
Imports SipServerComm
Imports DocDataDownload
Imports CommentHistory

Partial Public Class FormPatentView
    Inherits IxsaLix.Forms.SipSimpleForm

#Region " Private Fields "

#End Region

#Region " Save Doc Cmt "
    ''' <summary>
    ''' Comment and additional fields are saved independently. Passing True lets SaveDocCmt refresh
    ''' the family table only when the server accepts the comment, whereas the field branch always
    ''' refreshes.
    ''' </summary>
    Private Sub btnSaveDocCmt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveDocCmt.Click
        If meDocCmtChanged Then
            SaveDocCmt(True)
        End If
        If meAddFldChanged Then
            tabAddFld.Save(meDocId, meMemId, GLOB.User.Id, Nothing)
            SetDocCmtAddFldChange(False, False)
            UpdateFamilyTable(True)
        End If
    End Sub

    ''' <summary>
    ''' The dialog shows the selected status as an icon or colour swatch with its text, plus the
    ''' comment text when there is any. Yes saves without refreshing the family table. No unchecks
    ''' the status buttons and clears the comment flag. Changed additional fields are saved
    ''' afterwards without asking.
    ''' </summary>
    Private Sub CheckDocCmtChange()
        If meDocCmtChanged Then
            Dim df As New IxsaLix.Forms.DialogBox
            Dim pnl As New Panel
            Dim pic As New PictureBox
            Dim txt As New LngSelect.LocalisedControls.Label
            Dim t As New LngSelect.LocalisedControls.Label()
            ' This id-0, empty-text status is shown when no button is checked (statId is
            ' Integer.MinValue) or the id is missing from meStatList.
            Dim stat As DocCmtStatus = New DocCmtStatus(0, "")

            Dim statId = GetSelDocCmtStat()
            If meStatList.ContainsKey(statId) Then
                stat = meStatList(statId)
            End If

            pnl.Height = 20
            pnl.Dock = DockStyle.Top
            pic.Width = 20
            pic.Dock = DockStyle.Left
            If stat.IconOK Then
                pic.Image = stat.Icon
            Else
                pic.BackColor = stat.Color
            End If
            txt.Font = New Font("Verdana", 9)
            txt.Dock = DockStyle.Fill
            txt.TextAlign = ContentAlignment.MiddleLeft
            txt.AutoSize = False
            txt.Text = stat.Text

            t.Font = New Font("Verdana", 9)
            t.Dock = DockStyle.Top
            t.Height = 22
            t.Text = txtDocCmt.Text

            ' txt goes in before pic, so WinForms docks the later-added pic on the left first and
            ' the Fill label takes the remaining width.
            pnl.Controls.Add(txt)
            pnl.Controls.Add(pic)

            ' An empty comment leaves the text label out of the dialog entirely.
            If t.Text.Length = 0 Then
                df.ShowDialog("You have changed document comment, do you want to save?", "Save Comment",
                              New Control() {pnl, df.Buttons.Yes, df.Buttons.No})
            Else
                df.ShowDialog("You have changed document comment, do you want to save?", "Save Comment",
                              New Control() {pnl, t, df.Buttons.Yes, df.Buttons.No})
            End If
            If df.ClickedButton Is df.Buttons.Yes Then
                SaveDocCmt(False)
            Else
                SetDocCmtBtnChecked(False)
                ' Clears the change flag with the same arguments a successful save uses, so the
                ' prompt does not appear again for this edit.
                SetDocCmtAddFldChange(False, True)
            End If
        End If
        If meAddFldChanged Then
            tabAddFld.Save(meDocId, meMemId, GLOB.User.Id, Nothing)
            SetDocCmtAddFldChange(False, False)
        End If
    End Sub

    ''' <summary>
    ''' The server result counts as success only when CmtId is positive. On failure or a missing
    ''' status, a message is shown and the change flag stays set, so the edit is still pending.
    ''' </summary>
    Private Sub SaveDocCmt(ByVal doUpdateView As Boolean)
        Dim status As Integer = GetSelDocCmtStat()
        If status <> Integer.MinValue Then
            Dim cmt As DocumentComment = ServerDocComment.AddComment(meDocId, meMemId, status, txtDocCmt.Text, GLOB.User.Id)
            If cmt.CmtId > 0 Then
                SetDocCmtAddFldChange(False, True)
                If doUpdateView Then UpdateFamilyTable(True)
            Else
                Dim df As New IxsaLix.Forms.DialogBox
                df.ShowOk("Add comment failed.")
            End If
        Else
            Dim df As New IxsaLix.Forms.DialogBox
            df.ShowOk("Please select commnet status.")
        End If
    End Sub

    ''' <summary>
    ''' Each button's Name is parsed as the integer status id. If several buttons are checked, the
    ''' last one in collection order wins. Integer.MinValue is the sentinel for none checked.
    ''' </summary>
    Private Function GetSelDocCmtStat() As Integer
        Dim res As Integer = Integer.MinValue
        For Each ctrl As Control In pnlDocCmtButtons.Controls
            If TypeOf ctrl Is IxsaLix.Controls.SipSimpleButton Then
                If CType(ctrl, IxsaLix.Controls.SipSimpleButton).Checked Then
                    res = Convert.ToInt32(ctrl.Name)
                End If
            End If
        Next
        Return res
    End Function
#End Region

#Region " DocNo "
    ''' <summary>
    ''' The menu is built once on first use and reused, and it opens directly below txtDocNo.
    ''' </summary>
    Private Sub ShowDocNoMenu()
        If mDocNoMenu Is Nothing Then
            mDocNoMenu = New IxsaLix.Controls.SipContextMenu()
            mDocNoMenu.Items.Add(GLOB(2074)).Name = "itmCopy"
            mDocNoMenu.Items.Add(GLOB(5082)).Name = "itmLinkCopy"
        End If
        mDocNoMenu.Show(txtDocNo, 0, txtDocNo.Height)
    End Sub
    ''' <summary>
    ''' Items are told apart by the Name values assigned in ShowDocNoMenu.
    ''' </summary>
    Private Sub mDocNoMenu_ItemClicked(ByVal sender As Object, ByVal srcCtrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mDocNoMenu.ItemClicked
        If e.ClickedItem.Name = "itmCopy" Then
            Clipboard.SetText(txtDocNo.Text)
        ElseIf e.ClickedItem.Name = "itmLinkCopy" Then
            Clipboard.SetText(GetInventionExplorerLink(meDocId))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Link-count changes for documents not in meFamily are ignored. Otherwise the member's link
    ''' flag, the link indicator and the family table are updated.
    ''' </summary>
    Private Sub DocLinkBrowser_LinkListChanged(ByVal docId As Long, ByVal cnt As Integer)
        If meFamily.ContainsKey(docId) Then
            meFamily(docId).HasDocLinks = cnt > 0
            SetHasLink(New SetHasLinkVal(cnt > 0))
            UpdateFamilyTable(False)
        End If
    End Sub
    ''' <summary>
    ''' sender is late-bound here. The event carries the current member so listeners know which
    ''' document was selected or deselected.
    ''' </summary>
    Private Sub btnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
        If sender.Checked Then
            RaiseEvent ButtonClick(ButtonClickType.SelOn, meFamily(meDocId))
        Else
            RaiseEvent ButtonClick(ButtonClickType.SelOff, meFamily(meDocId))
        End If
    End Sub

    Private Sub tabAddFld_SomethingChaged() Handles tabAddFld.SomethingChaged
        SetDocCmtAddFldChange(True, False)
    End Sub
    ''' <summary>
    ''' The show-all button appears only while the image is narrower than 320 pixels.
    ''' </summary>
    Private Sub pnlTopRight_SizeChanged() Handles pnlTopRight.SizeChanged
        If picImage.Width < 320 Then
            picImage.pnlShowAllBtn.Visible = True
        Else
            picImage.pnlShowAllBtn.Visible = False
        End If
    End Sub
    Private Sub btnShowAllImgBtn_Click() Handles btnShowAllImgBtn.Click
        ' This leaves 340 pixels for the right pane, e.g. a width of 1000 puts the splitter at
        ' 660.
        splitMain.SplitterDistance = splitMain.Width - 340
    End Sub
    Private Sub itmCleverSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent StartCleverSearch(meDocId, meMemId)
    End Sub

#Region " Translation "

    ''' <summary>
    ''' The language list is loaded once. The dialog is rebuilt when it is missing or disposed, and
    ''' it always receives the latest available translations. Only OK shows the loading indicator
    ''' and requests the ticked sections for the language chosen in the dialog.
    ''' </summary>
    Private Sub btnTranslation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTranslation.Click
        If meLngLst.Count = 0 Then InitLngLst()
        If meFormTranslation Is Nothing Then meFormTranslation = New FormTranslation(meLngLst)
        If meFormTranslation.IsDisposed Then meFormTranslation = New FormTranslation(meLngLst)
        meFormTranslation.SetAvailTrans(meAvailTranslation)
        If (meFormTranslation.ShowDialog = Windows.Forms.DialogResult.OK) Then
            HostLoadingCircle.Visible = True
            meViewHandler.DownloadTranslation(meFormTranslation.GetTranslationLanguage(), meFormTranslation.chkTitle.Checked,
                                              meFormTranslation.chkAbst.Checked, meFormTranslation.chkClaim.Checked,
                                              meFormTranslation.chkDsc.Checked, txtDocNo.Text)
        End If
    End Sub

    ''' <summary>
    ''' Keys are the positions 0 to n-1, in the order the codes appear in the G_Trans_Lng user
    ''' option.
    ''' </summary>
    Private Sub InitLngLst()
        Dim lstLng As List(Of String) = SplitLanguage(SipServerComm.ServerUserOptions.UserOptions.ValStr("G_Trans_Lng"))
        For i As Long = 0 To lstLng.Count - 1
            meLngLst.Add(i, lstLng(i))
        Next
    End Sub
    ''' <summary>
    ''' Takes two-character codes, each followed by one separator character. For example, "en,
    ''' de,fr" yields "en", then the rest trims to "de,fr" and yields "de", and the final "fr" is
    ''' caught by the length-2 check below. A leftover of one character is dropped.
    ''' </summary>
    Private Function SplitLanguage(ByVal lngStr As String) As List(Of String)
        Dim res As New List(Of String)
        While lngStr.Length >= 3
            res.Add(lngStr.Substring(0, 2))
            lngStr = lngStr.Substring(3, lngStr.Length - 3)
            lngStr = lngStr.Trim
        End While
        If lngStr.Length = 2 Then
            res.Add(lngStr) 'add last one, or only one existed
        End If
        Return res
    End Function
    ''' <summary>
    ''' Only stored here, and handed to the translation dialog the next time it opens.
    ''' </summary>
    Private Sub SetTransButton(ByVal val As SetTransButtonValue)
        meAvailTranslation = val.AvailTrans
    End Sub

    ''' <summary>
    ''' Success hides the indicator. A failure with a message hides it and reports the error. A
    ''' failure without a message leaves the indicator visible. Invoke moves the hide onto the UI
    ''' thread when this is called from another thread.
    ''' </summary>
    Private Sub SetTranslationStatus(ByVal v As SetTransStatusValue)
        If v.Status = True Then
            If HostLoadingCircle.InvokeRequired Then
                HostLoadingCircle.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf InvokeTranslationInvisible))
            Else
                HostLoadingCircle.Visible = False
            End If
        ElseIf v.Status = False AndAlso String.IsNullOrEmpty(v.ErrMsg) = False Then
            If HostLoadingCircle.InvokeRequired Then
                HostLoadingCircle.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf InvokeTranslationInvisible))
            Else
                HostLoadingCircle.Visible = False
            End If
            MsgBox(String.Concat("Document: ", v.Doc, " Translation Error: ", v.ErrMsg))
        End If
    End Sub
    Private Sub InvokeTranslationInvisible()
        HostLoadingCircle.Visible = False
    End Sub

#End Region

    ''' <summary>
    ''' Signatures for the events this form raises to its host.
    ''' </summary>
    Public Delegate Sub ButtonClickEventHandler(ByVal t As ButtonClickType, ByVal actPat As SipPatentMember)
    Public Delegate Sub MemStatChangedEventHandler(ByVal memId As Long, ByVal stat As Long)
    Public Delegate Sub PatentChangeEventHandler(ByVal p As SipPatentMember)
    Public Delegate Sub SearchButtonClickEventHandler(ByVal t As ButtonClickType, ByVal lst As Dictionary(Of Long, String))
    Public Delegate Sub StartCleverSearchEventHandler(ByVal docId As Long, ByVal memId As Long)
End Class
