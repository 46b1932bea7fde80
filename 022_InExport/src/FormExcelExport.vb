' Lets the user choose which columns and additional fields an Excel export contains, remembers
' those choices, downloads the selected documents and writes them to a workbook. On load, each
' user additional field becomes a grid row, numeric control captions are localised, and earlier
' choices are restored, either from showCol once useAsDef is set or else from a flag string in the
' server user options. OK copies every choice back into showCol and the server options, downloads
' mDocIds through resList, resolves the output path and hands everything to ExcelExport_v2. The
' family view can replace mDocIds beforehand, so it must be used before OK to change what gets
' exported.
Imports IxsaLix.Language
Imports IxsaLix.Controls
Imports IxsaLix.Controls.Shapes
Imports IxsaLix.Types
Imports IxsaLix.Xml
Imports IxsaLix.Diagnostics
Imports IxsaLix.Forms
Imports LngSelect
Imports SipServerComm
Imports SipImageDownload
Imports DocDataDownload
Imports IPCSelect
Imports IxsaLix.Allgemein
Imports IxsaLix.Allgemein.VBConv
Imports System.ComponentModel

Public Class FormExcelExport

    ''' <summary>
    ''' Filled by Download in btnOk_Click; it also supplies the row data, images, patents and the
    ''' AddFldList that GetSelAddFlds reads, so those are only meaningful after the download.
    ''' </summary>
    Private resList As New ResultListData(ResultListData.ExportType.Excel)
    ''' <summary>
    ''' Mirrors the btnChkAll toggle: True means the next click clears everything. Load sets it to
    ''' True.
    ''' </summary>
    Private allChk As Boolean
    Private mUsr As User
    ''' <summary>
    ''' Starts as the ids passed to the constructor and may be replaced by the family view selection
    ''' before export.
    ''' </summary>
    Private mDocIds() As Integer = New Integer() {}
    Private mMemIds() As Long = New Long() {}
    Private mSvrOpt As New SipServerComm.ServerOptions(-1, ServerObject.Type.UserOption)
    ''' <summary>
    ''' Holds the template path restored or saved with the options, but btnOk_Click overwrites it
    ''' with the output workbook path, so a later OK on the same instance would save that output
    ''' path as the template.
    ''' </summary>
    Private tmplPath As String = ""
    ''' <summary>
    ''' Initialises the Form
    ''' </summary>
    ''' <param name="docIds">Document Ids to export</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal docIds As Integer(), ByVal memIds As Long(), ByVal usr As User)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        mDocIds = docIds
        mMemIds = memIds
        mUsr = usr
        InitializeComponent()
        ' 2611 is a localisation id resolved through LngSelect.LocalisationDb.
        colAddFldName.HeaderText = LngSelect.LocalisationDb.GetLng(2611)
    End Sub

    Private Sub FormExcelExport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        allChk = True
        progBar.Visible = False
        ' The Id of each field becomes the row key that GetSelAddFlds uses later to look the field
        ' up again.
        Dim usrAddFlds As AdditionalFieldList = InAdditionalField.GetFieldList(mUsr.Id)
        If usrAddFlds.Count > 0 Then
            For Each al As AdditionalField In usrAddFlds.Values
                ' Column 0 is the selection checkbox (starts unchecked), column 1 the field name.
                lstAddFlds.Rows.Add(al.Id, New Object() {False, al.Name})
            Next
        End If

        btnStatCmt.Items.Clear()
        ' The dropdown is rebuilt with four choices and reset to btnNone; InitDefVal may then
        ' select one of the comment modes.
        btnStatCmt.Items.AddRange(New ToolStripItem() {btnNone, btnPatFam, btnDoc, btnMaxEval})
        btnStatCmt.SelectItem(btnNone)
        SetLng()

        lstAddFlds.Font = New Font("Verdana", 9.0!)
        InitDefVal()

        ' This runs after InitDefVal, so any restored priority setting is cleared and hidden, and
        ' btnOk_Click then stores False for it.
        chkPriority.Visible = False
        chkPriority.Checked = False


        btnFamilyView.Visible = True

    End Sub

    Private Sub InitDefVal()

        ' useAsDef becomes True only in btnOk_Click, so until a first export is confirmed the
        ' choices come from the server instead.
        If showCol.useAsDef Then
            chkBxImg.Checked = showCol.ImgCol
            chkBxTitle.Checked = showCol.TitleCol
            chkBxAbst.Checked = showCol.AbstCol
            chkBxFiled.Checked = showCol.FiledCol
            chkBxRank.Checked = showCol.RankCol
            chkBxLds.Checked = showCol.LdsCol
            chkBxStat.Checked = showCol.StatCol
            chkBxApp.Checked = showCol.AppCol
            chkBxInv.Checked = showCol.InvCol
            chkBxLegalStat.Checked = showCol.LegalStatCol
            chkBxPub.Checked = showCol.PubCol
            chkBxCorpAbst.Checked = showCol.CorpAbstCol
            chkBxIPC.Checked = showCol.IpcCol
            chkCpc.Checked = showCol.CpcCol
            chkBxSgt.Checked = showCol.SgtCol
            chkBxFamId.Checked = showCol.FamIdCol
            chkBxFam.Checked = showCol.FamCol
            nudMaxFamCnt.Value = showCol.MaxPatFamCnt
            chkBxFamLegalStat.Checked = showCol.FamLegalStatCol
            chkBxDocNoLink.Checked = showCol.ShowDocNoLink
            chkBxOppDate.Checked = showCol.OppCol
            chkPdfLink.Checked = showCol.PdfDocLink
            tmplPath = showCol.TemplatePath
            chkPriority.Checked = showCol.Prio
            ' At most one comment mode is selected, checked in this order; if none is set, btnNone
            ' from Load stays selected.
            If showCol.CmtFamCol Then
                btnStatCmt.SelectItem(btnPatFam)
            ElseIf showCol.CmtDocCol Then
                btnStatCmt.SelectItem(btnDoc)
            ElseIf showCol.CmtValCol Then
                btnStatCmt.SelectItem(btnMaxEval)
            End If
        Else
            LoadOptFromSvr()
        End If
    End Sub

    ''' <summary>
    ''' A control whose Text is numeric is treated as holding a localisation id, e.g. a caption
    ''' "2611" becomes GetLng(2611).
    ''' </summary>
    Private Sub SetLng()
        Dim ctrl As Control
        Dim subCtrl As Control
        For Each ctrl In Me.Controls
            If IsNumeric(ctrl.Text) Then
                ' Children are translated only inside GroupBox1 and GroupBox2, and only when that
                ' group box's own caption is numeric as well.
                If ctrl.Name = "GroupBox1" Or ctrl.Name = "GroupBox2" Then
                    For Each subCtrl In ctrl.Controls
                        ' nudMaxFamCnt is skipped because its Text is its numeric value, not a
                        ' localisation id.
                        If IsNumeric(subCtrl.Text) And Not subCtrl.Name = "nudMaxFamCnt" Then
                            subCtrl.Text = LngSelect.LocalisationDb.GetLng(Convert.ToInt64(subCtrl.Text))
                        End If
                    Next
                End If
                ' The group box caption is translated after its children, because the numeric test
                ' on it has to happen first.
                ctrl.Text = LngSelect.LocalisationDb.GetLng(Convert.ToInt64(ctrl.Text))
            End If
        Next

    End Sub

    Private Sub btnChkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChkAll.Click
        If allChk = True Then
            ChkAll(False)
            allChk = False
            ' The button label switches between localisation ids 255 and 2607 to show what the
            ' next click will do.
            btnChkAll.LngId = 255
        Else
            ChkAll(True)
            allChk = True
            btnChkAll.LngId = 2607
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim excExp As New ExcelExport_v2()

        Dim dic As New Dictionary(Of String, Boolean)
        Dim doclnk As Boolean
        ' doclnk is the inverse of the checkbox: ticking "no link" passes False to the worksheet
        ' writer.
        If chkBxDocNoLink.Checked = True Then

            doclnk = False
        Else

            doclnk = True
        End If

        showCol.ImgCol = chkBxImg.Checked
        showCol.TitleCol = chkBxTitle.Checked
        showCol.AbstCol = chkBxAbst.Checked
        showCol.FiledCol = chkBxFiled.Checked
        showCol.RankCol = chkBxRank.Checked
        showCol.LdsCol = chkBxLds.Checked
        showCol.StatCol = chkBxStat.Checked
        showCol.AppCol = chkBxApp.Checked
        showCol.InvCol = chkBxInv.Checked
        showCol.LegalStatCol = chkBxLegalStat.Checked
        showCol.PubCol = chkBxPub.Checked
        showCol.CorpAbstCol = chkBxCorpAbst.Checked
        showCol.IpcCol = chkBxIPC.Checked
        showCol.CpcCol = chkCpc.Checked
        showCol.SgtCol = chkBxSgt.Checked
        showCol.FamIdCol = chkBxFamId.Checked
        showCol.FamCol = chkBxFam.Checked
        showCol.MaxPatFamCnt = CInt(nudMaxFamCnt.Value)
        showCol.FamLegalStatCol = chkBxFamLegalStat.Checked
        showCol.ShowDocNoLink = chkBxDocNoLink.Checked
        showCol.OppCol = chkBxOppDate.Checked
        showCol.PdfDocLink = chkPdfLink.Checked

        showCol.TemplatePath = tmplPath
        showCol.useAsDef = True
        showCol.Prio = chkPriority.Checked
        ' All three comment flags are cleared first, so at most one is set by the text comparison
        ' below; btnNone leaves all three False.
        showCol.CmtFamCol = False
        showCol.CmtDocCol = False
        showCol.CmtValCol = False
        If btnStatCmt.SelectedItem = btnPatFam.Text Then
            showCol.CmtFamCol = True
        ElseIf btnStatCmt.SelectedItem = btnDoc.Text Then
            showCol.CmtDocCol = True
        ElseIf btnStatCmt.SelectedItem = btnMaxEval.Text Then
            showCol.CmtValCol = True
        End If

        ' Options are saved before the download, so they persist even if the export is cancelled
        ' or no path is chosen.
        SveOptToSvr()


        btnCancel.Enabled = False
        btnOk.Enabled = False
        btnChkAll.Enabled = False
        progBar.Visible = True
        progBar.GrayPercent = 0

        ' Lets the form repaint the disabled buttons and the progress bar before the blocking
        ' download starts.
        Application.DoEvents()

        resList.Download(mDocIds, mUsr)

        tmplPath = GetFilePath(mDocIds)

        ' An empty path, from no ids or no chosen file, skips the export silently.
        If tmplPath <> "" Then

            If resList.Cancelled Then
                ' After a cancelled download, the user is asked only if at least one row arrived;
                ' otherwise nothing is written.
                If resList.RowCount > 0 Then
                    Dim dia As New DialogBox()
                    dia.ShowYesNo("Some infos were loaded, do you want to export them?", "SIP")

                    If dia.ClickedButton Is dia.Buttons.Yes Then
                        excExp.CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, doclnk, tmplPath, GetSelAddFlds, progBar)
                    End If
                End If

            Else
                excExp.CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, doclnk, tmplPath, GetSelAddFlds, progBar)
            End If
        End If
        ' The form is hidden rather than closed in every branch, including when nothing was
        ' exported.
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Gets the path from the templatefile in ExcelExportCommon and takes care of some formats
    ''' </summary>
    ''' <param name="docIds">list of relevant doc ids</param>
    ''' <returns>the complete path (with a sep at the end)</returns>
    ''' <remarks></remarks>
    Private Function GetFilePath(ByVal docIds() As Integer) As String
        Dim infoStr As String = ""
        Dim path As String = ""
        Dim orgCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' With no ids the returned path stays empty, which btnOk_Click treats as "do not export".
        If docIds.Count = 0 Then
            infoStr = "unable to export: no data available/selected"
        Else
            path = ExcelExportCommon.GetFilePath()
            If Not path = "" Then
                ' The extension check ignores case, e.g. "C:\out\list" becomes "C:\out\list.xlsx"
                ' while "Report.XLSX" is left unchanged.
                If Not path.EndsWith(".xlsx", System.StringComparison.OrdinalIgnoreCase) Then
                    path = path & ".xlsx"
                End If
            End If

        End If

        Return path
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Covers every additional field row and most column checkboxes, but leaves Rank, Lds, Stat,
    ''' Priority, the family count and the comment mode as they are. Checking all also ticks
    ''' chkBxDocNoLink, which turns document links off.
    ''' </summary>
    Private Sub ChkAll(ByVal chk As Boolean)
        For Each row As DataGridViewRow In lstAddFlds.Rows
            row.Cells(0).Value = chk
        Next
        chkBxDocNoLink.Checked = chk
        chkBxImg.Checked = chk
        chkBxTitle.Checked = chk
        chkBxAbst.Checked = chk
        chkBxFiled.Checked = chk
        chkBxPub.Checked = chk
        chkBxApp.Checked = chk
        chkBxInv.Checked = chk
        chkBxLegalStat.Checked = chk
        chkBxCorpAbst.Checked = chk
        chkBxIPC.Checked = chk
        chkCpc.Checked = chk
        chkBxSgt.Checked = chk
        chkBxFamId.Checked = chk
        chkBxFam.Checked = chk
        chkBxFamLegalStat.Checked = chk
        chkBxOppDate.Checked = chk
        chkPdfLink.Checked = chk

    End Sub

    ''' <summary>
    ''' Returns the ticked fields in grid order, looked up by row key in resList.AddFldList rather
    ''' than in the list loaded in Load; a key missing there would fail the lookup.
    ''' </summary>
    Private Function GetSelAddFlds() As List(Of AdditionalField)

        Dim selAddFlds As New List(Of AdditionalField)
        For Each row As SipViewRow In lstAddFlds.Rows
            If row.Cells(0).Value = True Then
                selAddFlds.Add(resList.AddFldList(row.Key))
            End If
        Next

        Return selAddFlds

    End Function

    Private Sub SveOptToSvr()

        ' Builds 25 characters of "0"/"1" (True converts to 1): 0 Img, 1 Title, 2 Abst, 3 Filed, 4
        ' Rank, 5 Lds, 6 Stat, 7 App, 8 Inv, 9 LegalStat, 10 Pub, 11 CorpAbst, 12–14 comment mode,
        ' 15 IPC, 16 Sgt, 17 FamId, 18 Fam, 19 FamLegalStat, 20 DocNoLink, 21 Cpc, 22 Priority, 23
        ' OppDate, 24 PdfLink. LoadOptFromSvr reads the same positions, so both must change
        ' together. Example: only image and title ticked gives "11" followed by 23 zeros.
        Dim optStr As String = String.Concat(New String(24) {Convert.ToInt32(chkBxImg.Checked).ToString, Convert.ToInt32(chkBxTitle.Checked).ToString,
            Convert.ToInt32(chkBxAbst.Checked).ToString, Convert.ToInt32(chkBxFiled.Checked).ToString, Convert.ToInt32(chkBxRank.Checked).ToString,
            Convert.ToInt32(chkBxLds.Checked).ToString, Convert.ToInt32(chkBxStat.Checked).ToString, Convert.ToInt32(chkBxApp.Checked).ToString,
            Convert.ToInt32(chkBxInv.Checked).ToString, Convert.ToInt32(chkBxLegalStat.Checked).ToString, Convert.ToInt32(chkBxPub.Checked).ToString,
            Convert.ToInt32(chkBxCorpAbst.Checked).ToString, Convert.ToInt32(btnStatCmt.SelectedItem = btnPatFam.Text).ToString, Convert.ToInt32(btnStatCmt.SelectedItem = btnDoc.Text).ToString,
            Convert.ToInt32(btnStatCmt.SelectedItem = btnMaxEval.Text).ToString, Convert.ToInt32(chkBxIPC.Checked).ToString,
            Convert.ToInt32(chkBxSgt.Checked).ToString, Convert.ToInt32(chkBxFamId.Checked).ToString, Convert.ToInt32(chkBxFam.Checked).ToString,
            Convert.ToInt32(chkBxFamLegalStat.Checked).ToString, Convert.ToInt32(chkBxDocNoLink.Checked).ToString, Convert.ToInt32(chkCpc.Checked).ToString,
            Convert.ToInt32(chkPriority.Checked).ToString, Convert.ToInt32(chkBxOppDate.Checked).ToString, Convert.ToInt32(chkPdfLink.Checked).ToString})

        Dim uOpt As New ServerUserOptions(mUsr.Id)
        uOpt.ValStr("exclExp_Opt") = optStr
        uOpt.ValNum("exclExp_OptFamCnt") = CInt(nudMaxFamCnt.Value)
        uOpt.ValStr("exclExp_OptTmplPath") = tmplPath
        ' The string, family count and template path are stored under the user's id in a single
        ' upload.
        uOpt.Upload()

    End Sub

    Private Sub LoadOptFromSvr()
        Dim uOpt As New ServerUserOptions(mUsr.Id)

        Dim optStr As String = uOpt.ValStr("exclExp_Opt")
        ' Strings shorter than 23 characters are ignored entirely, leaving the designer defaults.
        If optStr.Length < 23 Then
            Exit Sub
        End If
        ' Each character goes through Int32 to Boolean, so "0" is False and any other digit True;
        ' a non-digit character throws.
        chkBxImg.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(0))))
        chkBxTitle.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(1))))
        chkBxAbst.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(2))))
        chkBxFiled.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(3))))
        chkBxRank.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(4))))
        chkBxLds.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(5))))
        chkBxStat.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(6))))
        chkBxApp.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(7))))
        chkBxInv.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(8))))
        chkBxLegalStat.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(9))))
        chkBxPub.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(10))))
        chkBxCorpAbst.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(11))))
        ' Only the first set flag among positions 12–14 selects a mode; if none is set, the
        ' current selection stays.
        If Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(12)))) Then
            btnStatCmt.SelectItem(btnPatFam)
        ElseIf Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(13)))) Then
            btnStatCmt.SelectItem(btnDoc)
        ElseIf Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(14)))) Then
            btnStatCmt.SelectItem(btnMaxEval)
        End If
        chkBxIPC.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(15))))
        chkBxSgt.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(16))))
        chkBxFamId.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(17))))
        chkBxFam.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(18))))
        chkBxFamLegalStat.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(19))))
        chkBxDocNoLink.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(20))))
        chkCpc.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(21))))
        chkPriority.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(22))))
        ' Positions 23 and 24 are optional: a 23-character string loads everything else and leaves
        ' OppDate and PdfLink untouched.
        If optStr.Length > 23 Then
            chkBxOppDate.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(23))))
        End If
        If optStr.Length > 24 Then
            chkPdfLink.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(optStr.Chars(24))))
        End If
        nudMaxFamCnt.Value = uOpt.ValNum("exclExp_OptFamCnt")
        tmplPath = uOpt.ValStr("exclExp_OptTmplPath")
        ' A stored template that no longer exists is reported and then dropped, so it is not saved
        ' again on the next OK.
        If Not tmplPath = "" Then
            If Not IO.File.Exists(tmplPath) Then
                MsgBox("Template file does not exist: " & vbNewLine & vbNewLine & tmplPath)
                tmplPath = ""
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs both for the Help button and for F1 on the form; failures are reported and shown rather
    ''' than thrown.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnHelp.Click, Me.HelpRequested
        Try
            HelpLink.OpenHelp("G_Lnk_Help_ExcelExport_")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub NavigateURL(ByVal inUrl As String)
        Try
            Process.Start(inUrl)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The family count and family legal status only apply with the family column, so they are
    ''' enabled only while it is ticked. This fires only on a change, so until then the designer's
    ''' enabled state applies.
    ''' </summary>
    Private Sub chkBxFam_CheckedChanged(sender As Object, e As EventArgs) Handles chkBxFam.CheckedChanged
        If chkBxFam.Checked Then
            nudMaxFamCnt.Enabled = True
            chkBxFamLegalStat.Enabled = True
        Else
            nudMaxFamCnt.Enabled = False
            chkBxFamLegalStat.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The family view starts from the current member and document ids, and its result replaces
    ''' mDocIds in reverse order. A null or empty result keeps the previous ids; mMemIds is never
    ''' changed.
    ''' </summary>
    Private Sub btnFamilyView_Click_1(sender As Object, e As EventArgs) Handles btnFamilyView.Click
        Dim fItf As New FamilyView.Itf(mUsr, mMemIds, mDocIds)
        Dim pats() As Integer = New Integer() {}
        Dim actDocIdList As New List(Of Integer)
        pats = fItf.GetDocids
        If pats IsNot Nothing AndAlso pats.Count > 0 Then
            actDocIdList = pats.ToList
            actDocIdList.Reverse()
            mDocIds = actDocIdList.ToArray
        End If
    End Sub
End Class
