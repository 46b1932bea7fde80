' Manages the patent view form's splitter sizes, its search buttons, the Tools and View menus, and
' the bar of document comment status buttons. Server data for menus and status buttons is fetched
' on worker threads (the THREAD_ and TH_ methods). The results are then passed with Invoke to the
' INVOKE_ methods and to InitAddFldTab, which build controls on the UI thread. Column visibility
' is read from and written to the "PatViewColVisibleList" server option list, and uploads are
' serialised by meUpldOptLockObj. Status buttons, comment text edits and the cancel button share
' the save/cancel button state and the meDocCmtChanged / meAddFldChanged flags.
Imports System.Threading
Imports LngSelect.LocalisedControls
Imports LngSelect
Imports IxsaLix
Imports IxsaLix.Registry
Imports IxsaLix.FileSystem
Imports IxsaLix.Handlers
Imports IxsaLix.Windows.Forms
Imports SipServerComm
Imports IxsaLix.Math
Imports IxsaLix.basics.Numbers
Imports IxsaLix.Diagnostics
Imports IxsaLix.Controls
Imports IxsaLix.drawing
Imports IxsaLix.ImageResizer
Imports IxsaLix.ImageResizer.ResizeSettings
Imports SipImageDownload
Imports SIPFamilyChart
Imports SIPCitationTree
Imports CommentHistory
Imports DocDataDownload
Imports System.Collections.Generic
Imports LicenceInfo
Partial Public Class FormPatentView
    Inherits Forms.SipSimpleForm

#Region "metadata for import"

    ''' <summary>
    ''' Queues the delegate asynchronously with BeginInvoke and returns its IAsyncResult. Before the
    ''' window handle exists it returns Nothing rather than throwing. Any exception is reported and
    ''' also yields Nothing, so callers must accept a Nothing result.
    ''' </summary>
    Function DoInvoke(ByVal method As System.Delegate) As Object
        Try
            If Me.IsHandleCreated Then
                Return Me.BeginInvoke(method)
            Else
                Return Nothing
            End If
        Catch e As Exception
            ErrorReporting.ReportError(e)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same as the parameterless overload, but forwards args to the delegate.
    ''' </summary>
    Function DoInvoke(ByVal method As System.Delegate, ByVal ParamArray args() As Object) As Object
        Try
            If Me.IsHandleCreated Then
                Return Me.BeginInvoke(method, args)
            Else
                Return Nothing
            End If
        Catch e As Exception
            ErrorReporting.ReportError(e)
            Return Nothing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Stored values are panel sizes measured from the right and bottom edges, so the splitter
    ''' distance is rebuilt as Width - w. For example, Width 1200 and a stored 400 give a distance
    ''' of 800, so the right panel stays 400 wide when the form is resized. Stored values of 30 or
    ''' less are ignored.
    ''' </summary>
    Private Sub LoadSplitSettings()
        ' Assigning SplitterDistance below raises SplitterMoved; this flag stops those events from
        ' saving the half-restored values.
        noSplitSave = True
        Try
            Dim w As Long = GetSettingNum(IxsaLix.Registry.Classes.HKEY_CURRENT_USER, "PatentViewSplitW")
            Dim h As Long = GetSettingNum(IxsaLix.Registry.Classes.HKEY_CURRENT_USER, "PatentViewSplitH")
            If w > 30 Then
                splitMain.SplitterDistance = Width - w
            End If
            If h > 30 Then
                splitRight.SplitterDistance = Height - h
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
        ' Reset after the Try block so that a failed restore does not leave saving disabled.
        noSplitSave = False
    End Sub

    ''' <summary>
    ''' Saves the right and bottom panel sizes rather than raw splitter distances. It only writes
    ''' sizes above 30, the same threshold LoadSplitSettings applies.
    ''' </summary>
    Private Sub SaveSplitSettings()
        If Not noSplitSave Then
            If Width - splitMain.SplitterDistance > 30 Then
                SaveSetting(IxsaLix.Registry.Classes.HKEY_CURRENT_USER, "PatentViewSplitW", (Width - splitMain.SplitterDistance).ToString)
            End If
            If Height - splitRight.SplitterDistance > 30 Then
                SaveSetting(IxsaLix.Registry.Classes.HKEY_CURRENT_USER, "PatentViewSplitH", (Height - splitRight.SplitterDistance).ToString)
            End If
        End If
    End Sub

    Private Sub splitMain_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitMain.SplitterMoved
        SaveSplitSettings()
    End Sub

    Private Sub splitRight_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitRight.SplitterMoved
        SaveSplitSettings()
    End Sub

    ''' <summary>
    ''' Invoke blocks until the UI thread has applied the change, so this may be called from worker
    ''' threads.
    ''' </summary>
    Private Sub SetSearchButtonEnabled(ByVal isEnabled As Boolean, ctrl As IxsaLix.Controls.ToolStripButtonControl)
        Invoke(New TwoParameterHandler(AddressOf INVOKE_SetSearchButtonEnabled), isEnabled, ctrl)
    End Sub

    Private Sub INVOKE_SetSearchButtonEnabled(ByVal isEnabled As Boolean, ctrl As IxsaLix.Controls.ToolStripButtonControl)
        ' Below the required licence level the button is hidden and isEnabled is ignored.
        If Not GlobMain.Glob.User.LicenseIsHigher(4) Then
            ctrl.Visible = False
            Exit Sub
        End If
        ctrl.Enabled = isEnabled
        ' IIf evaluates both branches; a disabled button loses its image entirely.
        ctrl.Image = IIf(isEnabled, My.Resources.Plus_Loupe, Nothing)
        ctrl.Refresh()
    End Sub

    Private Sub btnAppToSarch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppToSarch.Click
        RaiseEvent SearchButtonClick(ButtonClickType.SearchAPP, GetDictFromList(lstApplicant))
    End Sub

    Private Sub btnInvToSarch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvToSarch.Click
        RaiseEvent SearchButtonClick(ButtonClickType.SearchINV, GetDictFromList(lstInventor))
    End Sub

    ''' <summary>
    ''' IPC entries are added before CPC entries, so when a key occurs in both lists the IPC text is
    ''' kept. CInt throws if an item Name is not numeric.
    ''' </summary>
    Private Sub btnIPCToSarch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIPCToSarch.Click
        Dim keylist As New Dictionary(Of Long, String)
        For Each lstitm As ToolStripItem In lstIpc.Items
            If Not keylist.ContainsKey(CInt(lstitm.Name)) Then
                keylist.Add(CInt(lstitm.Name), lstitm.Text)
            End If
        Next
        For Each lstitm As ToolStripItem In lstCpc.Items
            If Not keylist.ContainsKey(CInt(lstitm.Name)) Then
                keylist.Add(CInt(lstitm.Name), lstitm.Text)
            End If
        Next
        RaiseEvent SearchButtonClick(ButtonClickType.SearchIPC, keylist)
    End Sub

    ''' <summary>
    ''' Maps each item's Name, converted with CInt, to its Text. For duplicate keys the first item
    ''' wins, and an empty list gives an empty dictionary. No return type is declared, so the caller
    ''' receives the dictionary as Object.
    ''' </summary>
    Private Function GetDictFromList(lst As SipDropDownButton)
        Dim keylist As New Dictionary(Of Long, String)
        For Each lstitm As ToolStripItem In lst.Items
            If Not keylist.ContainsKey(CInt(lstitm.Name)) Then
                keylist.Add(CInt(lstitm.Name), lstitm.Text)
            End If
        Next
        Return keylist
    End Function

#Region "Tools Menu"

    ''' <summary>
    ''' Builds Tools entries that mirror toolbar buttons and reuse their images and click handlers.
    ''' Which entries appear depends on IsPremium, IsProfessional and Glob.User.TreeId.
    ''' </summary>
    Private Sub InitToolsMenu()
        Dim toolsHighlightMenuItm = GetToolItem("itmHL", "Highlighting", btnHLMenu.Image)
        Dim toolsOriginalMenuItm = GetToolItem("itmPDF", "Original", picDownloadPdf.Image)
        Dim toolsLegalStatusMenuItm = GetToolItem("itmLS", LocalisationDb.GetLng(72), picLegStat.Image)
        Dim toolsEMailMenuItm = GetToolItem("itmEMail", "E-Mail", btnSendPerEMail.Image)
        Dim toolsDocumentCommentMenuItm = GetToolItem("itmDocCmt", LocalisationDb.GetLng(66), btnDocComment.Image)
        Dim toolsFamilyChartMenuItm = GetToolItem("itmFamChart", LocalisationDb.GetLng(1952), My.Resources.famChart)
        Dim toolsCitationTreeMenuItm = GetToolItem("itmCitTree", LocalisationDb.GetLng(2637), My.Resources.citTree)
        Dim toolsCleverSearchTreeMenuItm = GetToolItem("itmCleverSearch", LocalisationDb.GetLng(2742), My.Resources.sql_join)
        Dim toolsKeywordsMenuItm = GetToolItem("itmKeyWords", LocalisationDb.GetLng(5016), btnKeywordsMenu.Image)
        Dim toolsLinksMenuItm = GetToolItem("itmLinks", LocalisationDb.GetLng(5017), My.Resources.File_20)
        Dim GooglePAFinderMenuItm = GetToolItem("itmGooglePAFinder", "Google Prior Art Finder", Nothing)
        'Tools
        ToolsToolStripMenuItem.ItemHeight = 22
        ToolsToolStripMenuItem.Items.Add(toolsOriginalMenuItm)
        ToolsToolStripMenuItem.Items.Add(toolsLegalStatusMenuItm)
        ToolsToolStripMenuItem.Items.Add(toolsEMailMenuItm)
        ToolsToolStripMenuItem.Items.Add(New ToolStripSeparator)
        ToolsToolStripMenuItem.Items.Add(toolsHighlightMenuItm)
        ' Keywords needs premium. The family chart needs professional or premium. The citation
        ' tree and clever search need premium.
        If IsPremium Then
            ToolsToolStripMenuItem.Items.Add(toolsKeywordsMenuItm)
        End If
        ToolsToolStripMenuItem.Items.Add(New ToolStripSeparator)
        ToolsToolStripMenuItem.Items.Add(toolsDocumentCommentMenuItm)
        ToolsToolStripMenuItem.Items.Add(toolsLinksMenuItm)
        If IsProfessional Or IsPremium Then
            ToolsToolStripMenuItem.Items.Add(New ToolStripSeparator)
            ToolsToolStripMenuItem.Items.Add(toolsFamilyChartMenuItm)
            If IsPremium Then
                ToolsToolStripMenuItem.Items.Add(toolsCitationTreeMenuItm)
                ToolsToolStripMenuItem.Items.Add(toolsCleverSearchTreeMenuItm)
            End If
        End If
        If Glob.User.TreeId = 4 Then
            ToolsToolStripMenuItem.Items.Add(New ToolStripSeparator)
            ToolsToolStripMenuItem.Items.Add(GooglePAFinderMenuItm)
            AddHandler GooglePAFinderMenuItm.Click, AddressOf itmGooglePAFinder_click
        End If


        ' Handlers are attached to every item, including ones not added for the current licence;
        ' those items never appear, so their handlers never fire.
        AddHandler toolsHighlightMenuItm.Click, AddressOf btnHLMenu_Click
        AddHandler toolsOriginalMenuItm.Click, AddressOf picDownloadPDF_Click
        AddHandler toolsLegalStatusMenuItm.Click, AddressOf picLegStat_Click
        AddHandler toolsEMailMenuItm.Click, AddressOf btnSendPerEMail_Click
        AddHandler toolsDocumentCommentMenuItm.Click, AddressOf btnDocComment_Click
        AddHandler toolsKeywordsMenuItm.Click, AddressOf btnKeywordsMenu_Click
        AddHandler toolsFamilyChartMenuItm.Click, AddressOf btnFamilyChart_Click
        AddHandler toolsCitationTreeMenuItm.Click, AddressOf itmCitTree_Click
        AddHandler toolsCleverSearchTreeMenuItm.Click, AddressOf itmCleverSearch_Click
        AddHandler toolsLinksMenuItm.Click, AddressOf picDocLink_Click
    End Sub

    ''' <summary>
    ''' Gives each additional field a column with an equal share of Panel1's width. For example, 3
    ''' fields in a 600 px panel give 200 px each. The last field's column is then docked to Fill so
    ''' it takes any remaining width. With no fields the loop does not run and SetColDock receives
    ''' 0.
    ''' </summary>
    Private Sub InitAddFldTab(addFld As AdditionalFieldList)
        Dim lastId As Long
        lastId = 0
        For Each fld As AdditionalField In addFld.Values
            tabAddFld.AddColumn(fld.Id.ToString, fld.Name, splitMain.Panel1.Width / addFld.Count)
            lastId = fld.Id
        Next
        tabAddFld.SetColDock(lastId, System.Windows.Forms.DockStyle.Fill)
        tabAddFld.InitItems()
    End Sub

    Private Sub InitViewMenu()
        ' A worker thread keeps the server fetch in THREAD_InitViewMenu from blocking form
        ' start-up.
        Dim loadMenuThread As New System.Threading.Thread(AddressOf THREAD_InitViewMenu)
        loadMenuThread.Start()
    End Sub

    Private Sub THREAD_InitViewMenu()
        Dim addFld As AdditionalFieldList
        ' The server call runs on the worker thread. The two Invoke calls then run synchronously
        ' on the UI thread, menu options first, then the table columns.
        addFld = InAdditionalField.GetFieldList(Glob.User.Id)
        ViewToolStripMenuItem.Invoke(New OneParameterHandler(AddressOf INVOKE_InitAddFldOptions), addFld)
        tabAddFld.Invoke(New OneParameterHandler(AddressOf InitAddFldTab), addFld)
    End Sub

    ''' <summary>
    ''' Standard columns use their Column enum value as the item name, and additional fields use
    ''' their Id. Because these names are numeric, GetToolItem sets Checked from ColumnVisible, and
    ''' CheckClicked can parse the name back into the option key.
    ''' </summary>
    Private Sub INVOKE_InitAddFldOptions(addFld As AdditionalFieldList)
        meFullTextHandler.SetAddFldList(addFld)

        'Add standard options
        ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(Column.LS).ToString, "Legal Status"))
        ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(Column.PDF).ToString, "PDF"))
        ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(Column.Lnk).ToString, "Link"))
        ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(Column.AppNo).ToString, Glob(2397)))
        ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(Column.Pub).ToString, Glob(2750)))
        ViewToolStripMenuItem.Items.Add(GetToolItem(CInt(Column.Filed).ToString, Glob(2419)))
        ViewToolStripMenuItem.Items.Add(New ToolStripSeparator)
        'Add additional field options
        For Each fld As AdditionalField In addFld.Values
            ViewToolStripMenuItem.Items.Add(GetToolItem(fld.Id.ToString, fld.Name))
        Next
    End Sub

    Private Function GetToolItem(inName As String, inText As String) As ToolStripMenuItem
        Return GetToolItem(inName, inText, Nothing)
    End Function

    ''' <summary>
    ''' A numeric inName is treated as a column key, and its checked state comes from the server
    ''' option list. Names such as "itmHL" stay unchecked.
    ''' </summary>
    Private Function GetToolItem(inName As String, inText As String, inImg As Image) As ToolStripMenuItem
        Dim ds As New ToolStripMenuItem
        ds.Name = inName
        ds.Text = inText
        If IsNumeric(inName) Then
            ds.Checked = ColumnVisible(inName)
        End If
        If inImg IsNot Nothing Then
            ds.Image = inImg
        End If
        Return ds
    End Function

    ''' <summary>
    ''' A column counts as visible unless an option says otherwise. Every option is scanned and the
    ''' last one whose Val1 matches decides, visible when Val2 &gt; 0. For example, entries (5,0)
    ''' then (5,1) make column 5 visible.
    ''' </summary>
    Public Function ColumnVisible(colKey As Integer) As Boolean
        Dim servOptList As New ServerOptionList(Glob.ServerOptions, "PatViewColVisibleList")
        Dim servOpt() As ServerOptionList.SvrOpt
        servOpt = servOptList.GetOptionList
        ColumnVisible = True
        For Each itm As ServerOptionList.SvrOpt In servOpt
            If itm.Val1 = colKey Then
                ColumnVisible = itm.Val2 > 0
            End If
        Next
    End Function

    Private Sub UploadServerOptions()
        ' Uploading runs on its own thread so the UI does not wait on the server.
        Dim updateThread As New System.Threading.Thread(AddressOf TH_UploadServerOptions)
        updateThread.Start()
    End Sub

    Private Sub TH_UploadServerOptions()
        ' The lock makes uploads from rapid successive toggles run one at a time.
        SyncLock meUpldOptLockObj
            Glob.ServerOptions.Upload()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Stores 1 for checked and 0 for unchecked, matching ColumnVisible's Val2 &gt; 0 test. The
    ''' family table is redrawn from the local options before the upload starts. sender is
    ''' late-bound for Name and Checked.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_CheckClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ViewToolStripMenuItem.CheckClicked
        Try
            Dim servOptList As New ServerOptionList(Glob.ServerOptions, "PatViewColVisibleList")
            Dim KeyId As Integer = CInt(sender.Name)
            Dim val As Integer = CInt(IIf(sender.Checked, 1, 0))
            servOptList.AddOption(KeyId, val)
            UpdateFamilyTable(False)
            UploadServerOptions()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub btnFamilyChart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Created on first use and then reused, so its patChange and refresh events reach the
        ' handlers below.
        If chart Is Nothing Then
            chart = New SIPFamilyChart.Itf
        End If
        chart.ShowFamilyChart(meMemId, Glob.User)
    End Sub

    Private Sub itmCitTree_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If citTree Is Nothing Then
            citTree = New SIPCitationTree.Itf
        End If
        citTree.setCitationTree(meMemId, Glob.User)
    End Sub

    ''' <summary>
    ''' An empty docId only brings the form forward. Otherwise the document is switched, with
    ''' meViewHandlerID incremented so each switch request carries a new id.
    ''' </summary>
    Private Sub FamilyChart_patChange(ByVal docId As String) Handles chart.patChange
        If docId <> "" Then
            meDocId = CLng(docId)
            meViewHandlerID += 1
            HostLoadingCircle.Visible = False
            meViewHandler.SwitchPatent(CLng(docId), meMemId, meViewHandlerID)
        End If
        If Not Visible Then
            Show()
        End If
        Focus()
    End Sub

    Private Sub CitationTree_patChange(ByVal docid As String, ByVal memid As Integer, ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal status As Integer) Handles citTree.patChange
        Dim val As New ViewParameter
        Dim p As New SipPatentMember
        p.DocId = CLng(docid)
        p.MemId = memid
        p.CC = cc
        p.DocNo = docno
        p.KD = kd
        val.Patent = p
        ' Status 0 leaves both flags at their defaults. Status 8 marks the document read. Any
        ' other value, for example 3, marks it both read and not relevant.
        Select Case status
            Case 0
            Case 8
                val.IsRead = True
            Case Else
                val.IsRead = True
                val.IsNotRelevant = True
        End Select
        UpdateView(val)
        If Not Me.Visible Then
            Show()
        End If
        Focus()
    End Sub

    ''' <summary>
    ''' Redraws the chart for the current family and re-enables its controls.
    ''' </summary>
    Private Sub FamilyChart_refresh() Handles chart.refresh
        chart.ShowFamilyChart(meMemId, Glob.User)
        chart.enableAll()
    End Sub

    Private Sub picDocLink_Click(sender As Object, e As EventArgs) Handles picDocLink.Click
        ShowDocLinks(meDocId)
    End Sub

    ''' <summary>
    ''' Uses the first EP or US member in meFamily's enumeration order. It builds the query from CC,
    ''' DocNo and KD concatenated, e.g. "EP" + "1234567" + "A1", opens it with Process.Start and
    ''' stops. If no member qualifies, a message box is shown instead.
    ''' </summary>
    Private Sub itmGooglePAFinder_click(ByVal sender As Object, ByVal e As System.EventArgs)
        For Each sPM As SipPatentMember In meFamily.Values
            If sPM.CC = "EP" Or sPM.CC = "US" Then
                System.Diagnostics.Process.Start("http://nullrefer.com/?https://www.google.com/patents/related/" + sPM.CC + sPM.DocNo.ToString + sPM.KD)
                Exit Sub
            End If
        Next
        MsgBox("No supported document (EP or US) in family!")
    End Sub

    ''' <summary>
    ''' Shows the shared link browser first, then loads the links for this document.
    ''' </summary>
    Private Sub ShowDocLinks(docId As Long)
        GlobMain.Glob.DocLinkBrowser.Show()
        GlobMain.Glob.DocLinkBrowser.ShowLinks(docId)
    End Sub

    ''' <summary>
    ''' The darker icon marks a document that has links; the light icon marks one that has none.
    ''' </summary>
    Private Sub SetHasLink(val As SetHasLinkVal)
        If val.HasLink Then
            picDocLink.Image = My.Resources.File_20
        Else
            picDocLink.Image = My.Resources.File_Light_20
        End If
    End Sub
#End Region

#Region "DocComment"

    Private Sub LoadDocCmtStat()
        ' The flag is set before the thread starts, so repeated calls start only one load, even if
        ' that load later fails.
        If Not meDocCmtStatLoaded Then
            meDocCmtStatLoaded = True
            Dim tLoadDocCmtStat As New System.Threading.Thread(AddressOf THREAD_LoadDocCmtStat)
            tLoadDocCmtStat.Start()
        End If
    End Sub
    Private Sub THREAD_LoadDocCmtStat()
        meStatList = ServerDocComment.GetCmtStatusList(Glob.User.Id)
        ' The list is kept in meStatList and also handed to the UI thread to build the buttons.
        pnlBottomBar.Invoke(New OneParameterHandler(AddressOf INVOKE_AddDocCmtStatButtons), meStatList)
    End Sub
    Private Sub INVOKE_AddDocCmtStatButtons(statLst As DocCmtStatusList)
        ' Statuses are ordered by their Value property and walked with First/Next until Nothing is
        ' returned.
        Dim SortLst As New IxsaLix.Collections.SortedList(statLst.Values, "Value", IxsaLix.Collections.SortedList.AttributeType.PropertyName)
        Dim docStat As DocCmtStatus = SortLst.First
        While docStat IsNot Nothing
            ' Only statuses whose permission is above read get a button, so read-only statuses
            ' cannot be picked here.
            If docStat.Pms > DocCmtStatPms.read Then
                pnlDocCmtButtons.Controls.Add(CreateDocCmtStatButton(docStat))
            End If
            docStat = SortLst.Next
        End While
    End Sub

    ''' <summary>
    ''' The button Name holds the status Id as text, so the chosen status can be identified from the
    ''' control.
    ''' </summary>
    Private Function CreateDocCmtStatButton(stat As DocCmtStatus) As IxsaLix.Controls.ToolStripButtonControl
        'Create Button
        Dim newButton As New IxsaLix.Controls.ToolStripButtonControl
        'Set properties
        newButton.UseFixedBackColor = True
        newButton.BackColor = Color.White
        newButton.Name = stat.Id.ToString
        newButton.Size = New Size(22, 22)
        newButton.Image = stat.Icon
        newButton.ToolTip = stat.Text
        newButton.Margin = New Padding(0)
        newButton.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Grad_Rect_normal
        AddHandler newButton.Click, AddressOf btnDocCmtStat_Click
        'Return result
        Return newButton
    End Function

    ''' <summary>
    ''' Only SipSimpleButton children of the panel are touched. Clearing all of them before checking
    ''' one gives radio-button behaviour.
    ''' </summary>
    Private Sub SetDocCmtBtnChecked(isChecked As Boolean)
        For Each ctrl As Control In pnlDocCmtButtons.Controls
            If TypeOf ctrl Is IxsaLix.Controls.SipSimpleButton Then
                CType(ctrl, IxsaLix.Controls.SipSimpleButton).Checked = isChecked
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every status button, checks the clicked one, then flags the comment as changed so
    ''' save and cancel become enabled.
    ''' </summary>
    Private Sub btnDocCmtStat_Click(sender As Object, e As EventArgs)
        SetDocCmtBtnChecked(False)
        sender.Checked = True
        SetDocCmtAddFldChange(True, True)
    End Sub

    ''' <summary>
    ''' Shows or hides the comment panel and its splitter together. The arrow image points the way
    ''' the panel will move on the next click.
    ''' </summary>
    Private Sub btnShowDocCmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowDocCmt.Click
        pnlDocCmt.Visible = btnShowDocCmt.Checked
        splitDocCmt.Visible = btnShowDocCmt.Checked
        If btnShowDocCmt.Checked Then
            btnShowDocCmt.Image = My.Resources.ArrowDown
        Else
            btnShowDocCmt.Image = My.Resources.ArrowUp
        End If
        ' Moves the splitter to index 0 of Panel1's controls, which sets its place in the docking
        ' layout order.
        splitMain.Panel1.Controls.SetChildIndex(splitDocCmt, 0)
    End Sub

    Private Sub txtDocCmt_TextChanged(sender As Object, e As EventArgs) Handles txtDocCmt.TextChanged
        SetDocCmtAddFldChange(True, True)
    End Sub

    ''' <summary>
    ''' Comment and additional-field edits share one pair of save/cancel buttons. isDocCmt selects
    ''' which change flag is updated.
    ''' </summary>
    Private Sub SetDocCmtAddFldChange(isChanged As Boolean, isDocCmt As Boolean)
        btnCnclDocCmt.Enabled = isChanged
        btnSaveDocCmt.Enabled = isChanged
        If isDocCmt Then
            meDocCmtChanged = isChanged
        Else
            meAddFldChanged = isChanged
        End If
    End Sub

    ''' <summary>
    ''' Clearing the text raises TextChanged, which marks the comment as changed. The two
    ''' SetDocCmtAddFldChange(False, ...) calls therefore come last, resetting both flags and
    ''' disabling the buttons.
    ''' </summary>
    Private Sub btnCnclDocCmt_Click(sender As Object, e As EventArgs) Handles btnCnclDocCmt.Click
        txtDocCmt.TextBox.Clear()
        tabAddFld.Clear()
        SetDocCmtBtnChecked(False)
        SetDocCmtAddFldChange(False, True)
        SetDocCmtAddFldChange(False, False)
    End Sub

#End Region


End Class
