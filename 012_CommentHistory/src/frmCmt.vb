' Shows and edits the comments kept for one document, the family note shared by its family, and
' the document's additional field values. Init runs once with the user. SetData runs for each
' document: it resets the controls and starts a DataDownload, whose DocCmtReady, FamCmtReady and
' AddFldReady events fill the status list, the grid, the note and the field tab through Invoke
' calls onto the UI thread. Typing, picking a status or changing a field enables Save and Cancel.
' Save sends the fields, the note and the comment to the server services in that order and raises
' the public events for listeners. The grid rows are keyed by comment id and tied to CommentList
' through the hidden clmnCmtId cell, and CmtStatusList permissions decide which rows may be edited
' or deleted.
Imports SipServerComm
Imports LngSelect
Imports IxsaLix.Diagnostics
Imports IxsaLix.Types
Imports IxsaLix.Forms

Public Class frmCmt

    Inherits IxsaLix.Forms.SipSimpleForm
    ''' <summary>
    ''' Raised from save after the family note has been uploaded, with the ids taken from corpAbst
    ''' and the uploaded text.
    ''' </summary>
    Public Event FamCommentChanged(ByVal famId As Long, ByVal memId As Long, ByVal newCmt As String)
    ''' <summary>
    ''' Raised after a comment is added or modified, with isDelete False, or removed, with isDelete
    ''' True. It carries the comment's new status, or for a delete the status it had.
    ''' </summary>
    Public Event DocCmtStatChanged(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long, ByVal cmtId As Long, ByVal s As DocCmtStatus, ByVal isDelete As Boolean)
    ''' <summary>
    ''' Raised from save only when the additional field tab reports at least one changed value.
    ''' </summary>
    Public Event AddFldChanged(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long, ByVal chngAddFldData As AdditionalFieldDataList)

    ''' <summary>
    ''' Placeholder with id -1 until Init or SetData supplies a user. Its Id is passed to every
    ''' download and server call.
    ''' </summary>
    Private User As New IxsaLix.Types.User(-1, "<UNDEFINED>")
    ''' <summary>
    ''' Rebuilt from the note box on every text change. Save uploads it only while famCmtChanged is
    ''' set.
    ''' </summary>
    Private corpAbst As CorporateAbstract = Nothing

    ''' <summary>
    ''' Indexed by status id and replaced as a whole by DocCommentReady. Each status carries the
    ''' permission level (Pms) checked before a comment may be saved, edited or deleted.
    ''' </summary>
    Private CmtStatusList As New DocCmtStatusList
    ''' <summary>
    ''' Indexed by comment id. The grid's clmnCmtId cell holds the key used to find a row's comment
    ''' here.
    ''' </summary>
    Private CommentList As New DocCommentList

    ''' <summary>
    ''' meDocId, meMemId and meFamId are set by SetDocument and then used by the download and server
    ''' calls. A meMemId of zero or less keeps note edits from being counted.
    ''' </summary>
    Private meDocId As Long = 0
    Private meMemId As Long = 0
    Private meFamId As Long = 0

    ''' <summary>
    ''' meCC, meDocNo and meKD are joined with spaces into the number shown in rTxtBxPatNo and in
    ''' new rows. For example, XX, 1000 and B1 give "XX 1000 B1".
    ''' </summary>
    Private meCC As String = ""
    Private meDocNo As String = ""
    Private meKD As String = ""
    ' The family note as loaded or last saved, which a cancel restores.
    Private meFamCmt As String = ""

    ''' <summary>
    ''' The download in progress for the current document. StartDownload replaces it each time it
    ''' runs.
    ''' </summary>
    Private meDataDownload As DataDownload = Nothing
    ''' <summary>
    ''' Shared by every DataDownload this form creates.
    ''' </summary>
    Private meCallHandler As New IxsaLix.Threading.MultipleCallHandler
    ''' <summary>
    ''' Guarded by SyncLock Me so that the additional field columns are built only once for the life
    ''' of the form.
    ''' </summary>
    Private meAddFldInitDone As Boolean = False

    ''' <summary>
    ''' docCmtChanged tells save to process the comment editor. famCmtChanged tells save to upload
    ''' corpAbst. Cancel clears both.
    ''' </summary>
    Private docCmtChanged As Boolean = False
    Private famCmtChanged As Boolean = False

    ''' <summary>
    ''' True only while HandleRowSelection copies a stored comment into the editor, so
    ''' rTxtBxCmt_TextChanged does not treat that load as a user edit.
    ''' </summary>
    Private docCmtIsFromLst As Boolean = False

    ''' <summary>
    ''' Column header texts are replaced by localised strings looked up by numeric key.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clmnPatNo.HeaderText = LngSelect.LocalisationDb.GetLng(2424)
        clmnDate.HeaderText = LngSelect.LocalisationDb.GetLng(1049)
        clmnCmtName.HeaderText = LngSelect.LocalisationDb.GetLng(2425)
        clmnCmt.HeaderText = LngSelect.LocalisationDb.GetLng(66)
        clmnStat.HeaderText = LngSelect.LocalisationDb.GetLng(2048)
    End Sub

    ''' <summary>
    ''' Must run before the form is used. CreateHandle forces a window handle, so the Invoke calls
    ''' made from download threads have a handle to marshal to even before the form is first shown.
    ''' </summary>
    Public Sub Init(ByVal inUser As IxsaLix.Types.User)
        User = inUser
        addFldTab.InitServer(inUser.Id)
        InitKeyEvents()
        Try
            CreateHandle()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Private Sub InitKeyEvents()
        AddKeyCombination(New KeyCombination(Keys.Alt, Keys.E))
        AddKeyCombination(New KeyCombination(Keys.Alt, Keys.Q))
    End Sub

    ''' <summary>
    ''' The order matters. Controls go to the idle state first, then the new ids are stored, because
    ''' StartDownload reads them. The field columns are built once and their values cleared. The
    ''' given note is shown until the download delivers its own, and a Nothing user keeps the
    ''' previous one.
    ''' </summary>
    Public Sub SetData(ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String, ByVal inFamCmt As String, ByVal inDocId As Long, ByVal inMemId As Long, ByVal inFamId As Long, ByVal inUser As IxsaLix.Types.User)
        If inUser IsNot Nothing Then
            User = inUser
        End If
        SetCtrlEnabledOnCancelClick()
        SetDocument(inDocId, inMemId, inFamId, inCC, inDocNo, inKD)
        InitAddFld()
        addFldTab.Clear()
        SetFamComment(inFamCmt)
        ShowInitializeRow()
        StartDownload()
    End Sub
    Private Sub StartDownload()
        ' The previous download is cancelled and detached first, so its results can no longer
        ' reach this form's handlers and overwrite the new document's data.
        If meDataDownload IsNot Nothing Then
            meDataDownload.Cancel()
            RemoveHandler meDataDownload.DocCmtReady, AddressOf DocCommentReady
            RemoveHandler meDataDownload.FamCmtReady, AddressOf SetFamComment
            RemoveHandler meDataDownload.AddFldReady, AddressOf SetAdditionalFields
            meDataDownload = Nothing
        End If
        ' Uses the current User.Id and the ids stored by SetDocument, so SetDocument must come
        ' first.
        meDataDownload = New DataDownload(User.Id, meCallHandler)
        AddHandler meDataDownload.DocCmtReady, AddressOf DocCommentReady
        AddHandler meDataDownload.FamCmtReady, AddressOf SetFamComment
        AddHandler meDataDownload.AddFldReady, AddressOf SetAdditionalFields
        meDataDownload.StartDownload(User.Id, meDocId, meMemId, meFamId)
    End Sub

    ''' <summary>
    ''' Besides storing the ids, shows the joined document number, the current user's name and the
    ''' current time in the header boxes.
    ''' </summary>
    Public Sub SetDocument(ByVal inDocId As Long, ByVal inMemId As Long, ByVal inFamId As Long, ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String)
        meDocId = inDocId
        meMemId = inMemId
        meFamId = inFamId
        meCC = inCC
        meDocNo = inDocNo
        meKD = inKD
        SetCtrlText(rTxtBxPatNo, inCC & " " & inDocNo & " " & inKD)
        SetCtrlText(rTxtBxName, User.Name)
        SetCtrlText(rTxtBxDte, Date.Now)
    End Sub
    ''' <summary>
    ''' Off the UI thread it posts the update with BeginInvoke and returns at once, so the text may
    ''' appear after the caller has moved on.
    ''' </summary>
    Public Sub SetCtrlText(ByVal txtBox As IxsaLix.Controls.SipFlatTextBox, ByVal inTxt As String)
        If txtBox.InvokeRequired Then
            txtBox.BeginInvoke(New IxsaLix.Handlers.TwoParameterHandler(AddressOf INVOKE_SetCtrlText), txtBox, inTxt)
        Else
            INVOKE_SetCtrlText(txtBox, inTxt)
        End If
    End Sub
    Public Sub INVOKE_SetCtrlText(ByVal txtBox As IxsaLix.Controls.SipFlatTextBox, ByVal inTxt As String)
        txtBox.Text = inTxt
    End Sub
    ''' <summary>
    ''' Designer texts that are numeric are treated as localisation keys and replaced. Any other
    ''' text is left as it is.
    ''' </summary>
    Private Sub frmCmt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Application.EnableVisualStyles()
        Try

            ' When New is enabled no edit is pending, so Save and Cancel start disabled.
            If cmdNewCmt.Enabled Then
                cmdSveCmt.Enabled = False
                cmdCancel.Enabled = False
            End If

            If IsNumeric(btnCmtHstr.Text) Then
                btnCmtHstr.Text = LngSelect.LocalisationDb.GetLng(btnCmtHstr.Text)
            End If

            If IsNumeric(cmdNewCmt.Text) Then
                cmdNewCmt.Text = LngSelect.LocalisationDb.GetLng(cmdNewCmt.Text)
            End If

            If IsNumeric(cmdSveCmt.Text) Then
                cmdSveCmt.Text = LngSelect.LocalisationDb.GetLng(cmdSveCmt.Text)
            End If
            If IsNumeric(cmdCancel.Text) Then
                cmdCancel.Text = LngSelect.LocalisationDb.GetLng(cmdCancel.Text)
            End If

            lblAddFld.Text = LngSelect.LocalisationDb.GetLng(1582)
            lblFamCmt.Text = LngSelect.LocalisationDb.GetLng(2429)
            lblPatCmt.Text = LngSelect.LocalisationDb.GetLng(147) & " " & LngSelect.LocalisationDb.GetLng(2255)

            Me.Text = LngSelect.LocalisationDb.GetLng(66) & " " & LngSelect.LocalisationDb.GetLng(2255)


            ' The comment text passed to Rows.Add is drawn as multiline sub text across columns 3
            ' to 4, in rows 40 pixels high.
            dataGridVwPatCmt.GridColor = Color.FromArgb(255, 160, 160, 160)
            dataGridVwPatCmt.ColorGradientSelection = False
            dataGridVwPatCmt.ResizeColumn = -1
            dataGridVwPatCmt.RowHeight = 40
            dataGridVwPatCmt.ShowSubText = True
            dataGridVwPatCmt.SubTextStartColumn = 3
            dataGridVwPatCmt.SubTextEndColumn = 4
            dataGridVwPatCmt.SubTextPositionY = 0
            dataGridVwPatCmt.SubTextHeight = 40
            dataGridVwPatCmt.SubTextMultiline = True

            ' Only the headers of the first six columns are localised here.
            For i As Integer = 0 To 5
                If IsNumeric(dataGridVwPatCmt.Columns(i).HeaderText) Then
                    dataGridVwPatCmt.Columns(i).HeaderText = LngSelect.LocalisationDb.GetLng(dataGridVwPatCmt.Columns(i).HeaderText)
                End If
            Next i

            dataGridVwPatCmt.Columns("clmnCmt").MinimumWidth = 120
            dataGridVwPatCmt.Columns("clmnCmt").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dataGridVwPatCmt.Columns("clmnCmt").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dataGridVwPatCmt.Columns("clmnRem").CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dataGridVwPatCmt.Columns("clmnClr").CellTemplate.Style.Alignment = DataGridViewContentAlignment.TopLeft
            ' The delete column is visible only to a user whose TreeId is 0 or who is a super
            ' admin.
            dataGridVwPatCmt.Columns("clmnRem").Visible = (User.TreeId = 0) Or User.IsSuperAdmin

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub frmCmt_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' A close by the user is always cancelled. The form is only hidden, and only when no
            ' edit is pending.
            If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
            ' A close by the user never destroys the form, so the same instance can be reused by
            ' the next SetData call.
            e.Cancel = True
            ' A pending edit is detected by Save or Cancel being enabled. Closes for any other
            ' reason were let through above.
            If cmdCancel.Enabled Or cmdSveCmt.Enabled Then
                Dim dlg As New DialogBox
                dlg.ShowError("You need to finish your comment first!")
            Else
                Me.Hide()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Also the handler for FamCmtReady. meFamCmt becomes the text that Cancel restores.
    ''' </summary>
    Public Sub SetFamComment(ByVal inCmt As String)
        meFamCmt = inCmt
        rTxtBxAbst.SetText(inCmt, True)
    End Sub
    Private Sub cmdNewCmt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewCmt.Click
        Try
            ' The selection is cleared because save adds a new row only when nothing is selected.
            ' With a row still selected, save would modify that comment instead.
            If dataGridVwPatCmt.SelectedRows.Count > 0 Then
                dataGridVwPatCmt.ClearSelection()
            End If
            cmdSveCmt.Enabled = True
            cmdCancel.Enabled = True

            cmdNewCmt.Enabled = False

            ' The grid stays disabled during the edit so the selection, and with it the save
            ' target, cannot change.
            dataGridVwPatCmt.Enabled = False

            cmboBoxStat.SelectedKey = Nothing
            cmboBoxStat.BackColor = Color.White

            rTxtBxCmt.Text = ""
            rTxtBxCmt.ReadOnly = False
            rTxtBxCmt.Enabled = True
            rTxtBxCmt.BackColor = Color.White
            rTxtBxPatNo.Text = meCC & " " & meDocNo & " " & meKD

            cmboBoxStat.Enabled = True

            docCmtChanged = True
            ' With exactly one selectable status it is chosen at once and focus moves to the text.
            ' With more, the drop-down opens so the user picks one. With none, nothing is chosen
            ' and save will exit early.
            If cmboBoxStat.Items.Count > 0 Then
                If cmboBoxStat.Items.Count = 1 Then
                    cmboBoxStat.SelectedKey = cmboBoxStat.Items(0).Name
                    rTxtBxCmt.Focus()
                Else
                    cmboBoxStat.PerformDropDown()
                End If
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Changed field values are thrown away by reloading them from the server on a
            ' background thread.
            If addFldTab.SomethingChanged Then
                addFldTab.SetChanged(False)
                InitAddFldValues()
            End If

            If corpAbst Is Nothing Then
                corpAbst = New CorporateAbstract
            End If
            ' The flags and buttons below are reset only after the note is restored, so any change
            ' notice raised by this assignment is overridden.
            rTxtBxAbst.Text = meFamCmt

            docCmtChanged = False
            famCmtChanged = False

            SetCtrlEnabledOnCancelClick()

            ' s stays a new DocCmtStatus unless a status key is present.
            Dim s As New DocCmtStatus
            If cmboBoxStat.SelectedKey.Trim.Length > 0 Then
                s = CmtStatusList(CInt(cmboBoxStat.SelectedKey))
            End If

            Dim selectedRows As Integer = dataGridVwPatCmt.SelectedRows.Count
            ' The first selected row is deselected and is selected again only when s grants more
            ' than add permission.
            If selectedRows > 0 Then
                Dim firstSelectedRow As Integer = dataGridVwPatCmt.SelectedRows(0).Index
                dataGridVwPatCmt.ClearSelection()
                If s.Pms > DocCmtStatPms.add Then
                    dataGridVwPatCmt.Rows(firstSelectedRow).Selected = True
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The idle state: New enabled, Save, Cancel and the status box disabled, and the comment
    ''' editor empty and read-only.
    ''' </summary>
    Private Sub SetCtrlEnabledOnCancelClick()
        cmdSveCmt.Enabled = False
        cmdCancel.Enabled = False
        cmdNewCmt.Enabled = True
        cmboBoxStat.SelectedKey = Nothing
        cmboBoxStat.BackColor = Color.White
        cmboBoxStat.Enabled = False
        rTxtBxAbst.Enabled = True
        rTxtBxCmt.Text = ""
        rTxtBxCmt.Enabled = False
        rTxtBxCmt.ReadOnly = True
        dataGridVwPatCmt.Enabled = True
    End Sub
    ''' <summary>
    ''' The fields are saved first, then the family note, then the comment. Save fills addFldChng
    ''' with the changed field values.
    ''' </summary>
    Private Sub cmdSveCmt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSveCmt.Click
        Try
            Dim addFldChng As AdditionalFieldDataList = Nothing
            Dim addFldOk As Boolean = addFldTab.Save(meDocId, meMemId, User.Id, addFldChng)
            If addFldChng.Count > 0 Then
                RaiseEvent AddFldChanged(meFamId, meMemId, meDocId, addFldChng)
            End If

            ' When the field save fails, the stored values are reloaded so the tab shows what the
            ' server holds.
            If addFldOk = False Then
                InitAddFldValues()
            End If

            If (corpAbst IsNot Nothing) And famCmtChanged Then
                SendFamCmtToSvr()
                ' meFamCmt is updated so a later Cancel restores the saved text, not the text
                ' loaded at first.
                meFamCmt = corpAbst.Text
                RaiseEvent FamCommentChanged(corpAbst.FamId, corpAbst.MemId, corpAbst.Text)
                famCmtChanged = False
            End If

            ' The early exits below skip the button reset at the end, so Save and Cancel stay
            ' enabled and the edit remains open.
            If docCmtChanged Then
                'Do nothing if user does not want to change anything
                If (rTxtBxCmt.Text = "") And (cmboBoxStat.SelectedItem Is Nothing) Then
                    Exit Sub
                End If
                If cmboBoxStat.SelectedKey.Trim.Length = 0 Then
                    Exit Sub
                End If
                Dim s As DocCmtStatus = CmtStatusList(Convert.ToInt32(cmboBoxStat.SelectedKey))
                ' Only a chosen status granting more than read permission is saved. With no row
                ' selected a new comment is added; otherwise the selected comment is modified.
                If s.Pms > DocCmtStatPms.read Then
                    SetRow(Nothing, dataGridVwPatCmt.SelectedRows.Count = 0)
                    docCmtChanged = False
                    ' After a modify the selection is dropped and the header number is shown again
                    ' in place of the row's number.
                    If dataGridVwPatCmt.SelectedRows.Count > 0 Then
                        dataGridVwPatCmt.ClearSelection()
                        SetCtrlText(rTxtBxPatNo, meCC & " " & meDocNo & " " & meKD)
                    End If
                End If
            End If


            cmdSveCmt.Enabled = False
            cmdCancel.Enabled = False
            cmdNewCmt.Enabled = True
            dataGridVwPatCmt.Enabled = True
            rTxtBxAbst.Enabled = True

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a server list for the note's creator, with one entry for the member and the note
    ''' text, and uploads it.
    ''' </summary>
    Private Sub SendFamCmtToSvr()
        Dim slist As New ServerFamCmtList(corpAbst.CreateUserId)
        slist.SetFamMemId(corpAbst.MemId, corpAbst.FamId)
        slist.Add(corpAbst.MemId, corpAbst.Text)
        slist.Upload()
    End Sub
    ''' <summary>
    ''' Returns the affected row index, or -1 when nothing was added or changed. With addNew and no
    ''' inCmt it creates the comment on the server from the editor. With addNew and inCmt, as from
    ''' the download, it only adds the row.
    ''' </summary>
    Private Function SetRow(ByVal inCmt As DocumentComment, ByVal addNew As Boolean) As Integer
        SetRow = -1
        If addNew Then
            Dim cmt As DocumentComment = Nothing
            If inCmt Is Nothing Then
                Dim statId As Integer = CInt(cmboBoxStat.SelectedKey)
                cmt = ServerDocComment.AddComment(meDocId, meMemId, statId, rTxtBxCmt.Text, User)
                ' A non-positive id from the server means nothing was created, so no event is
                ' raised, nothing goes into CommentList and no row is added.
                If cmt.CmtId > 0 Then
                    RaiseEvent DocCmtStatChanged(meFamId, meMemId, meDocId, cmt.CmtId, CmtStatusList(statId), False)
                    cmt.CC = meCC
                    cmt.DocNo = meDocNo
                    cmt.KD = meKD
                    CommentList.Add(cmt.CmtId, cmt)
                End If
            Else
                cmt = inCmt
            End If
            If cmt.CmtId > 0 Then
                SetRow = AddNewRow(cmt)
            End If
            Exit Function
        End If

        ' Modify mode. It acts only when the comment's stored status grants more than add
        ' permission, and it updates the grid cells only when ModifyComment returns True.
        Dim selectedRows As Integer = dataGridVwPatCmt.SelectedRows.Count
        If selectedRows > 0 Then
            Dim newStatId As Integer = CInt(cmboBoxStat.SelectedKey)
            Dim selectedRow As Integer = dataGridVwPatCmt.SelectedRows(0).Index
            Dim cmtId As Long = dataGridVwPatCmt.RowsOrg(selectedRow).Cells("clmnCmtId").Value
            Dim cmt As DocumentComment = CommentList(cmtId)
            If CmtStatusList(cmt.StatId).Pms > DocCmtStatPms.add Then
                cmt.Comment = rTxtBxCmt.Text
                cmt.StatId = newStatId
                If ServerDocComment.ModifyComment(cmt.CmtId, cmt.StatId, cmt.Comment, User) Then
                    RaiseEvent DocCmtStatChanged(meFamId, meMemId, meDocId, cmt.CmtId, CmtStatusList(cmt.StatId), False)
                    dataGridVwPatCmt.RowsOrg(selectedRow).Cells("clmnCmt").Value = rTxtBxCmt.Text
                    dataGridVwPatCmt.Rows(selectedRow).SubText = rTxtBxCmt.Text
                    ' The status appears twice: as an image with the status value in clmnClr, and
                    ' as text in clmnStat.
                    CType(dataGridVwPatCmt.RowsOrg(selectedRow).Cells("clmnClr"), IxsaLix.Controls.SipImageCell).Image = GetStatImage(CmtStatusList(cmt.StatId))
                    CType(dataGridVwPatCmt.RowsOrg(selectedRow).Cells("clmnClr"), IxsaLix.Controls.SipImageCell).Value = CmtStatusList(cmt.StatId).Value
                    dataGridVwPatCmt.RowsOrg(selectedRow).Cells("clmnStat").Value = CmtStatusList(cmt.StatId).Text
                    SetRow = selectedRow
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Clicking the drawn sub text counts the same as selecting the row.
    ''' </summary>
    Private Sub dataGridVwPatCmt_SubTextClick(ByVal row As IxsaLix.Controls.SipViewRow, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dataGridVwPatCmt.SubTextClick
        HandleRowSelection()
    End Sub
    Private Sub dataGridVwPatCmt_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dataGridVwPatCmt.CellMouseClick
        Try
            If e.RowIndex > -1 Then
                HandleRowSelection()
                ' A click in the delete column first selects the row. Deletion is offered only
                ' when the comment's status grants more than add permission.
                If e.ColumnIndex = dataGridVwPatCmt.Columns("clmnRem").Index Then
                    Dim cmtId As Long = dataGridVwPatCmt.RowsOrg(e.RowIndex).Cells("clmnCmtId").Value
                    Dim s As DocCmtStatus = CmtStatusList(CommentList(cmtId).StatId)
                    If s.Pms > DocCmtStatPms.add Then
                        If ShowDeleteBox() Then
                            If ServerDocComment.RemoveComment(cmtId, User.Id) Then
                                RaiseEvent DocCmtStatChanged(meFamId, meMemId, meDocId, cmtId, s, True)
                                ' Rows are keyed by comment id in AddNewRow, so the id alone
                                ' removes the right row.
                                dataGridVwPatCmt.Rows.Remove(cmtId)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when OK was clicked. Cancel or closing the dialog returns False.
    ''' </summary>
    Private Function ShowDeleteBox() As Boolean
        Dim dlg As New DialogBox
        Dim btns() As Control = {dlg.Buttons.OK, dlg.Buttons.Cancel}
        ShowDeleteBox = False
        dlg.ShowDialog(LngSelect.LocalisationDb.GetLng(2083) & "?", "", btns, dlg.Images.Delete)
        If dlg.ClickedButton Is dlg.Buttons.OK Then
            ShowDeleteBox = True
        End If
    End Function
    ''' <summary>
    ''' Typing starts an edit only for a selected row whose comment is in CommentList and whose
    ''' status grants more than add permission. Text loaded by HandleRowSelection is ignored.
    ''' </summary>
    Private Sub rTxtBxCmt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rTxtBxCmt.TextChanged
        Try
            If dataGridVwPatCmt.SelectedRows.Count < 1 Then
                Exit Sub
            End If

            Dim selectedRow As Integer = dataGridVwPatCmt.SelectedRows(0).Index
            Dim cmtId As Long = dataGridVwPatCmt.RowsOrg(selectedRow).Cells("clmnCmtId").Value

            If CommentList.ContainsKey(cmtId) Then
                Dim s As DocCmtStatus = CmtStatusList(CommentList(cmtId).StatId)
                If s.Pms > DocCmtStatPms.add Then
                    If docCmtIsFromLst Then
                        Exit Sub
                    End If
                    cmdSveCmt.Enabled = True
                    cmdCancel.Enabled = True
                    cmdNewCmt.Enabled = False
                    dataGridVwPatCmt.Enabled = False

                    docCmtChanged = True
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A field change enables Save and Cancel but leaves the grid and New enabled.
    ''' </summary>
    Private Sub addFldTab_SomethingChaged() Handles addFldTab.SomethingChaged
        cmdSveCmt.Enabled = True
        cmdCancel.Enabled = True
    End Sub
    ''' <summary>
    ''' One of two handlers for note changes. Edits count only once a member id above zero has been
    ''' set.
    ''' </summary>
    Private Sub rTxtBxAbst_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rTxtBxAbst.TextChanged
        If meMemId > 0 Then
            cmdSveCmt.Enabled = True
            cmdCancel.Enabled = True
            famCmtChanged = True
        End If
    End Sub

    Private Sub dataGridVwPatCmt_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dataGridVwPatCmt.ColumnHeaderMouseClick
        Try
            ' A click on the header of column 1 always sorts by clmnTme descending. Repeated
            ' clicks do not reverse the order.
            If e.ColumnIndex = 1 Then
                dataGridVwPatCmt.Sort(dataGridVwPatCmt.Columns("clmnTme"), System.ComponentModel.ListSortDirection.Descending)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub ShowInitializeRow()
    End Sub
    ''' <summary>
    ''' Replaces all rows with one row keyed -99 whose first cell reads "Initialize ...".
    ''' HandleRowSelection ignores it because its id is not positive.
    ''' </summary>
    Private Sub INVOKE_ShowInitializeRow()
        dataGridVwPatCmt.Rows.Clear()
        Dim values() As Object = {}
        Array.Resize(values, dataGridVwPatCmt.Columns.Count)
        For Each value As Object In values
            value = ""
        Next
        values(0) = "Initialize ..."
        dataGridVwPatCmt.Rows.Add(-99, values)
    End Sub
    ''' <summary>
    ''' The row is keyed by CmtId so Rows(cmtId) and Rows.Remove(cmtId) can find it. The grid is
    ''' sorted by clmnTme descending after each add, so the returned index is the row's position
    ''' after sorting. An exception gives -1.
    ''' </summary>
    Private Function AddNewRow(ByVal cmt As DocumentComment) As Integer
        Dim newRow As IxsaLix.Controls.SipViewRow = Nothing
        Try
            Dim values() As Object = {}
            Array.Resize(values, dataGridVwPatCmt.Columns.Count)

            'Fills Row with values
            values(0) = cmt.CC & " " & cmt.DocNo & " " & cmt.KD
            values(1) = cmt.CrDate
            ' The name cell holds the editor's first and last name, with the e-mail on a second
            ' line.
            values(2) = cmt.LModUsr.PreName & " " & cmt.LModUsr.SurName & Environment.NewLine & cmt.LModUsr.Email
            values(3) = cmt.Comment
            values(4) = CmtStatusList(cmt.StatId).Value
            values(5) = CmtStatusList(cmt.StatId).Text
            values(6) = "X" 'This would be icon on remove button
            values(7) = cmt.LMod
            values(8) = cmt.CmtId

            dataGridVwPatCmt.Rows.Add(cmt.CmtId, values, cmt.Comment)
            newRow = dataGridVwPatCmt.Rows(cmt.CmtId)

            newRow.SubTextControl.ScrollBars = RichTextBoxScrollBars.None
            newRow.SubTextControl.Font = New Drawing.Font("Verdana", 9, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, 0)
            AddHandler newRow.SubTextControl.LinkClicked, AddressOf TextBox_LinkClicked

            newRow.Cells("clmnCmt").Style.ForeColor = Color.White
            newRow.Cells("clmnRem").Style.Padding = New Padding(0, 2, 0, 0)
            newRow.Cells("clmnClr").Style.Padding = New Padding(0, 1, 0, 0)

            'set image in column clormn
            CType(newRow.Cells("clmnClr"), IxsaLix.Controls.SipImageCell).Image = GetStatImage(CmtStatusList(cmt.StatId))
            CType(newRow.Cells("clmnClr"), IxsaLix.Controls.SipImageCell).Value = CmtStatusList(cmt.StatId).Value

            ' Each add overwrites the date box, so after a full load it shows the last-modified
            ' date of the comment added last.
            rTxtBxDte.Text = cmt.LMod

            dataGridVwPatCmt.Sort(dataGridVwPatCmt.Columns("clmnTme"), System.ComponentModel.ListSortDirection.Descending)

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return -1
        End Try
        Return newRow.Index
    End Function

    ''' <summary>
    ''' With no selection the editor and the status box are emptied and disabled. Rows without a
    ''' positive id, such as the placeholder, are ignored.
    ''' </summary>
    Private Sub HandleRowSelection()
        Try
            If dataGridVwPatCmt.SelectedRows.Count < 1 Then
                rTxtBxCmt.Text = ""
                cmboBoxStat.SelectedKey = Nothing
                cmboBoxStat.BackColor = Color.White
                rTxtBxCmt.Enabled = False
                cmboBoxStat.Enabled = False
                Exit Sub
            End If

            Dim selRow As IxsaLix.Controls.SipViewRow = dataGridVwPatCmt.SelectedRows(0)
            Dim cmtId As Long = selRow.Cells("clmnCmtId").Value

            If cmtId <= 0 Then
                Exit Sub
            End If
            Dim cmt As DocumentComment = CommentList(cmtId)
            Dim s As DocCmtStatus = CmtStatusList(cmt.StatId)
            If cmtId > 0 Then
                rTxtBxCmt.Enabled = True
                cmboBoxStat.Enabled = True
                ' An empty number cell leaves the editor enabled but loads nothing into it.
                If selRow.Cells("clmnPatNo").Value = "" Then
                    Exit Sub
                End If
                rTxtBxPatNo.Text = CStr(selRow.Cells("clmnPatNo").Value)
                rTxtBxDte.Text = CStr(selRow.Cells("clmnDate").Value)
                rTxtBxName.Text = cmt.LModUsr.PreName + " " + cmt.LModUsr.SurName + IIf(cmt.LModUsr.Email.Length > 0, " (" + cmt.LModUsr.Email + ")", "")

                ' The flag pair keeps this load from enabling Save through rTxtBxCmt_TextChanged.
                docCmtIsFromLst = True
                rTxtBxCmt.Text = CStr(selRow.Cells("clmnCmt").Value)
                docCmtIsFromLst = False

                cmboBoxStat.SelectedKey = CStr(s.Id)
                ' Only statuses granting more than add permission make the text editable. The
                ' caret is placed at the end of the loaded text.
                If s.Pms > DocCmtStatPms.add Then
                    rTxtBxCmt.Select()
                    rTxtBxCmt.TextBox.Select(rTxtBxCmt.Text.Length, 0)
                    rTxtBxCmt.ReadOnly = False
                    cmboBoxStat.Enabled = True
                Else
                    rTxtBxCmt.ReadOnly = True
                    cmboBoxStat.Enabled = False
                End If
            Else
                rTxtBxPatNo.Text = ""
                rTxtBxDte.Text = ""
                rTxtBxName.Text = ""
                rTxtBxCmt.Text = ""
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Colours the box with the chosen status. An edit starts only for a selected, editable comment
    ''' whose status actually changed. During a new comment nothing is selected, so the handler
    ''' returns before colouring.
    ''' </summary>
    Private Sub cmboBoxStat_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles cmboBoxStat.ItemSelected
        Try
            If cmboBoxStat.SelectedItem Is Nothing Then
                Exit Sub
            End If

            If dataGridVwPatCmt.SelectedRows.Count = 0 Then
                Exit Sub
            End If
            cmboBoxStat.BackColor = CmtStatusList(key).Color

            If cmdSveCmt.Enabled Then
                rTxtBxCmt.Select()
                rTxtBxCmt.TextBox.Select(rTxtBxCmt.Text.Length, 0)
            End If

            Dim selectedRow As Integer = dataGridVwPatCmt.SelectedRows(0).Index
            Dim cmtId As Long = dataGridVwPatCmt.RowsOrg(selectedRow).Cells("clmnCmtId").Value

            Dim s As DocCmtStatus = CmtStatusList(CommentList(cmtId).StatId)
            If s.Pms > DocCmtStatPms.add Then
                If dataGridVwPatCmt.SelectedRows.Count < 1 Then
                    Exit Sub
                End If

                ' Picking the same status the comment already has is not counted as a change.
                If s.Id = Convert.ToInt32(cmboBoxStat.SelectedKey) Then
                    Exit Sub
                End If
                cmdSveCmt.Enabled = True
                cmdCancel.Enabled = True
                cmdNewCmt.Enabled = False
                dataGridVwPatCmt.Enabled = False

                docCmtChanged = True
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Text that is not an absolute URI is retried with the http scheme put in front. Only http,
    ''' https, ftp and mailto targets are started; anything else, or text that still fails to parse,
    ''' is ignored.
    ''' </summary>
    Private Shared Sub OpenLink(ByVal linkText As String)
        Dim target As Uri = Nothing
        If Not Uri.TryCreate(linkText, UriKind.Absolute, target) Then
            If Not Uri.TryCreate(Uri.UriSchemeHttp & Uri.SchemeDelimiter & linkText, UriKind.Absolute, target) Then
                Exit Sub
            End If
        End If
        If target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps OrElse _
           target.Scheme = Uri.UriSchemeFtp OrElse target.Scheme = Uri.UriSchemeMailto Then
            System.Diagnostics.Process.Start(target.AbsoluteUri)
        End If
    End Sub

    Private Sub rTxtBxAbst_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rTxtBxAbst.LinkClicked
        Try
            OpenLink(e.LinkText)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub TextBox_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rTxtBxCmt.LinkClicked
        Try
            OpenLink(e.LinkText)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Called by the download, possibly on a worker thread. Both lists are replaced first, because
    ''' filling the grid looks up status images in the new CmtStatusList.
    ''' </summary>
    Public Sub DocCommentReady(ByVal cmtStatList As DocCmtStatusList, ByVal cmtList As DocCommentList)
        CmtStatusList = cmtStatList
        CommentList = cmtList

        InitEvaluationAttributes()
        InitFamEvaluations()
    End Sub

    Private Sub InitFamEvaluations()
        Try
            dataGridVwPatCmt.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf INVOKE_InitFamEvaluations))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every row from CommentList. The sort in AddNewRow orders them newest first. The
    ''' selection is then cleared so no comment is open for editing.
    ''' </summary>
    Private Sub INVOKE_InitFamEvaluations()
        dataGridVwPatCmt.Rows.Clear()
        For Each cmt As DocumentComment In CommentList.Values
            SetRow(cmt, True)
        Next
        dataGridVwPatCmt.ClearSelection()
        SetCtrlText(rTxtBxPatNo, meCC & " " & meDocNo & " " & meKD)
    End Sub

    Private Sub InitEvaluationAttributes()
        Try
            cmboBoxStat.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf INVOKE_InitEvaluationAttributes))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Private Sub INVOKE_InitEvaluationAttributes()
        Dim r As DocCmtStatus
        ' Statuses are listed in ascending order of their Value read as an integer.
        Dim list As New IxsaLix.Collections.SortedList(CmtStatusList.Values, "Value", IxsaLix.Collections.SortedList.AttributeType.Integer)
        r = list.First
        cmboBoxStat.Items.Clear()
        Do Until r Is Nothing
            ' Only statuses granting more than read permission are offered. The item Name is the
            ' status id, so SelectedKey yields the id used as the CmtStatusList index.
            If r.Pms > DocCmtStatPms.read Then
                Dim item As New LngSelect.LocalisedControls.ToolStripMenuItem(r.Text, GetStatImage(r, 16))
                item.Name = r.Id.ToString()
                item.Enabled = r.Pms > DocCmtStatPms.read
                cmboBoxStat.Items.Add(item)
            End If
            r = list.Next
        Loop
    End Sub

    ''' <summary>
    ''' With a pending edit it asks whether to save. The buttons are disabled either way, and a Yes
    ''' runs the normal save. The rows are cleared only when a window handle exists, since Invoke
    ''' needs one.
    ''' </summary>
    Public Sub ClearList()
        Try
            If cmdSveCmt.Enabled Then
                Dim dlg As New IxsaLix.Forms.DialogBox
                dlg.ShowYesNo(LngSelect.LocalisationDb.GetLng(709), GlobalDeclarations.frmComment.Text)
                cmdSveCmt.Enabled = False
                cmdCancel.Enabled = False
                If dlg.ClickedButton Is dlg.Buttons.Yes Then
                    cmdSveCmt_Click(Nothing, Nothing)
                End If
            End If
            If Me.IsHandleCreated Then
                dataGridVwPatCmt.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf INVOKE_ClearList))
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Private Sub INVOKE_ClearList()
        dataGridVwPatCmt.Rows.Clear()
    End Sub

    ''' <summary>
    ''' An imgSize of -1 returns a full-size clone of the icon.
    ''' </summary>
    Public Shared Function GetStatImage(ByVal s As DocCmtStatus) As Image
        Return GetStatImage(s, -1)
    End Function
    ''' <summary>
    ''' With an icon, a positive imgSize gives a square thumbnail of that size. Without an icon, a
    ''' 16 by 16 bitmap filled with the status colour is returned whatever imgSize is.
    ''' </summary>
    Public Shared Function GetStatImage(ByVal s As DocCmtStatus, ByVal imgSize As Integer) As Image
        If s.IconOK Then
            If imgSize > 0 Then
                Return s.Icon.GetThumbnailImage(imgSize, imgSize, Nothing, IntPtr.Zero)
            Else
                Return s.Icon.Clone
            End If
        Else
            Dim bmp As New Drawing.Bitmap(16, 16)
            Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
            g.Clear(s.Color)
            g.Dispose()
            Return bmp
        End If
    End Function

    Private Sub btnCmtHstr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCmtHstr.Click
        Try
            Dim myFormCmtHsty As New FormCommentHistory
            ' Opens the history for the current member and family with the current user.
            myFormCmtHsty.Show(meMemId, meFamId, User, Me)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first call fetches the field list and builds columns. The flag is set inside the
    ''' lock before the fetch, so concurrent or later calls skip it.
    ''' </summary>
    Public Sub InitAddFld()
        Dim fldLst As SipServerComm.AdditionalFieldList = Nothing
        SyncLock Me
            If meAddFldInitDone = False Then
                meAddFldInitDone = True
                fldLst = InAdditionalField.GetFieldList(User.Id)
                InitAddFldColumns(fldLst)
            End If
        End SyncLock
    End Sub
    Private Sub InitAddFldColumns(ByVal fldLst As AdditionalFieldList)
        Dim lastId As Long = 0
        For Each fld As AdditionalField In fldLst.Values
            ' The column key is the field id as text, which INVOKE_SetAdditionalFields uses to
            ' place values. Each column gets the form width divided by the field count; for
            ' example, 900 pixels and 3 fields give 300 each.
            addFldTab.AddColumn(fld.Id.ToString(), fld.Name, CInt(Me.Width / fldLst.Count))
            ' lastId keeps the id of the last field enumerated. That column gets Fill docking.
            lastId = fld.Id
        Next

        ' The column of the last field enumerated is set to Fill so it takes the remaining width.
        addFldTab.SetColDock(lastId, DockStyle.Fill)

        addFldTab.InitItems()
    End Sub
    ''' <summary>
    ''' Runs the server query on a new thread so the UI is not blocked. The result comes back
    ''' through SetAdditionalFields.
    ''' </summary>
    Private Sub InitAddFldValues()
        Dim thread As New System.Threading.Thread(AddressOf THREAD_InitAddFldValues)
        thread.Start()
    End Sub
    Private Sub THREAD_InitAddFldValues()
        Dim fldVals As AdditionalFieldDataList = Nothing
        ' Shares the SyncLock Me with InitAddFld, so a reload never overlaps the column setup.
        SyncLock Me
            Dim addFld As New InAdditionalField
            Dim fldLst As New SipServerComm.AdditionalFieldList
            fldVals = addFld.GetFieldData(User.Id, New Long() {meDocId}, 0, fldLst)
        End SyncLock
        SetAdditionalFields(fldVals)
    End Sub
    Private Sub SetAdditionalFields(ByVal fldVals As AdditionalFieldDataList)
        ' Invoke blocks the calling thread until the UI thread has applied the values. Both the
        ' download event and the reload thread arrive here.
        Me.Invoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf INVOKE_SetAdditionalFields), New Object() {fldVals})
    End Sub
    ''' <summary>
    ''' Clears all values first, then sets each value under the column keyed by its field id.
    ''' </summary>
    Private Sub INVOKE_SetAdditionalFields(ByVal fldVals As AdditionalFieldDataList)
        addFldTab.Clear()
        For Each fldVal As AdditionalFieldData In fldVals
            addFldTab.SetText(fldVal.FldId.ToString(), fldVal.Value)
        Next
    End Sub

    ''' <summary>
    ''' The second handler for the same event. It rebuilds corpAbst from the current text and ids on
    ''' every change, so save uploads the latest text.
    ''' </summary>
    Private Sub rTxtBxAbst_TextChanged() Handles rTxtBxAbst.TextChanged
        corpAbst = New CorporateAbstract
        corpAbst.Text = rTxtBxAbst.Text
        corpAbst.CreateUserId = User.Id
        corpAbst.MemId = meMemId
        corpAbst.FamId = meFamId
    End Sub
End Class
