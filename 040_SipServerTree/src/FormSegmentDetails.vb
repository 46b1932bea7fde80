''' <summary>
''' A modal dialog that shows one segment's title, description, comment, e-mail notification, linked
''' search, filter and per-user observation flags, and sends back only what the user changed.
''' Callers must open it through the ShowDialog overload: it stores the segment and list, loads
''' users and filters from the server, and fills the observation grid and filter combo before Load
''' runs. Load fills the text fields, and for high segment ids it starts two worker threads that
''' fetch the notification settings and the search list and hand the results back to the UI thread
''' with Invoke. Every edit handler records a key in chngList through AddChange, which also enables
''' OK. UploadToServer reads those keys to decide which server calls to make.
''' </summary>
Public Class FormSegmentDetails
    ''' <summary>
    ''' Set by ShowDialog and used only by UploadToServer for its SetSegmentDetails calls.
    ''' </summary>
    Dim meSegmentList As PublicSegmentList = Nothing
    Dim meSgt As SipServerComm.SipServerSegment = Nothing
    ''' <summary>
    ''' Search objects keyed by id. It starts as an empty table, so lookups before the worker thread
    ''' replaces it find nothing instead of failing.
    ''' </summary>
    Dim meSrchList As New Hashtable
    Dim meNotifyInterval As SipServerComm.NotifyInterval = Nothing
    ''' <summary>
    ''' Stays False until INVOKE_InitEmailInterval has filled the interval list, so the programmatic
    ''' selection made there is not recorded as a user change.
    ''' </summary>
    Dim meNotifyInitDone As Boolean = False
    ''' <summary>
    ''' Holds the distinct change keys "tit", "dsc", "cmt", "srch", "filter", "ntfy" and "famObs".
    ''' AddChange never adds a key twice.
    ''' </summary>
    Dim chngList As New List(Of String)
    ''' <summary>
    ''' While True, AddChange ignores events, so code that fills controls does not count as an edit.
    ''' </summary>
    Dim noChng As Boolean = False
    ''' <summary>
    ''' Starts as an empty array, so InitObsList adds no rows if loading the users fails.
    ''' </summary>
    Dim meUsrLst As IxsaLix.Types.User() = New IxsaLix.Types.User() {}
    ''' <summary>
    ''' Maps filter id to display text. It is filled by GetAllUsrAndFilter and read back by
    ''' GetActFilterId to turn the combo text into an id.
    ''' </summary>
    Dim filterLst As Hashtable


    Public Sub New()
        InitializeComponent()
        DataGridViewTextBoxColumn1.HeaderText = LngSelect.LocalisationDb.GetLng(1649)
        DataGridViewTextBoxColumn2.HeaderText = LngSelect.LocalisationDb.GetLng(1480)
        DataGridViewTextBoxColumn3.HeaderText = LngSelect.LocalisationDb.GetLng(1481)
        colPms.HeaderText = LngSelect.LocalisationDb.GetLng(1051)
        colUsrNme.HeaderText = LngSelect.LocalisationDb.GetLng(1649)
        colPreNme.HeaderText = LngSelect.LocalisationDb.GetLng(1480)
        colNme.HeaderText = LngSelect.LocalisationDb.GetLng(1481)
        colNotify.HeaderText = LngSelect.LocalisationDb.GetLng(1651)
    End Sub

    ''' <summary>
    ''' Entry point that replaces the plain ShowDialog. The server data is loaded and both lists are
    ''' filled before MyBase.ShowDialog, which blocks until Close.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal inSgt As SipServerComm.SipServerSegment, ByVal inSegmentList As PublicSegmentList)

        filterLst = New Hashtable
        meSgt = inSgt
        meSegmentList = inSegmentList

        Dim firstFilter As Long
        ' The Boolean result is ignored; if the call fails, meUsrLst keeps its empty array and the
        ' grid stays empty.
        GetAllUsrAndFilter(CType(GLOB.User, IxsaLix.Types.KeyNameType).Id, GLOB.User.PW, meSgt.Id, meUsrLst, filterLst, firstFilter)

        InitObsList()

        ' Selecting the combo item here fires SelectedIndexChanged and records "filter", which is
        ' why Load later clears chngList and UpdateControls disables OK again.
        InitFilterList(filterLst, firstFilter)

        btnHelp.ToolTip = LngSelect.LocalisationDb.GetLng(2511) 'Hilfe Lnk aufrufen

        MyBase.ShowDialog()
    End Sub

    ''' <summary>
    ''' Items are added in the Hashtable's key enumeration order. The preselection looks the active
    ''' id up as an Int32 key, and a conversion overflow is caught and leaves nothing selected.
    ''' </summary>
    Private Sub InitFilterList(filterLst As Hashtable, actFilterId As Long)
        For idx As Integer = 0 To filterLst.Count - 1
            cmboBxFilter.Items.Add(filterLst(filterLst.Keys()(idx)))
        Next

        Try
            Dim id As Integer = Convert.ToInt32(actFilterId)
            cmboBxFilter.SelectedItem = CStr(filterLst(id))
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ME_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateControls()
        ' Only segments with an Id of at least 100000000 load notification and search data; below
        ' that the search button text stays empty and its buttons stay disabled.
        If meSgt.Id >= 100000000 Then
            InitEmailInterval()
            InitSearchList()

        End If

        If LicenceInfo.LicenceInfo.IsStandard Or LicenceInfo.LicenceInfo.IsViewer Then
            tabCtrl.TabPages.Remove(tabPms)
            tabCtrl.TabPages.Remove(tabObs)
        End If

        ' tabPms is removed whatever the licence, so only tabObs depends on the check above.
        tabCtrl.TabPages.Remove(tabPms)

        ' Discards changes recorded while the dialog was being filled, such as the filter
        ' selection made in ShowDialog.
        chngList.Clear()
        InitObsTxt()
    End Sub

#Region "Notification"
    Private Sub InitEmailInterval()
        ' The server call runs on a separate thread so the dialog opens without waiting for it.
        Dim myThread As New System.Threading.Thread(AddressOf THREAD_InitEmailInterval)
        myThread.Start()
    End Sub

    Private Sub THREAD_InitEmailInterval()
        Dim isEnabled As Boolean
        Dim interval As SipServerComm.NotifyInterval
        isEnabled = False
        ' isEnabled starts False and is passed to the server call; whatever value it holds
        ' afterwards is forwarded to the UI thread.
        interval = GLOB.Server.GetSegmentNotify(meSgt.Id, isEnabled)
        Try
            ' Any exception from Invoke, for example when the form is already gone, is swallowed
            ' and the thread simply ends.
            lstEmailInterval.Invoke(New IxsaLix.Handlers.TwoParameterHandler(AddressOf INVOKE_InitEmailInterval), isEnabled, interval)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub INVOKE_InitEmailInterval(ByVal isEnabled As Boolean, ByVal interval As SipServerComm.NotifyInterval)
        lstEmailInterval.Items.Clear()
        ' Each item's Name is the numeric enum value as a string, so the CStr(CLng(...)) keys used
        ' elsewhere match it.
        lstEmailInterval.Items.Add(LngSelect.LocalisationDb.GetLng(2224)).Name = CStr(SipServerComm.NotifyInterval.Day)
        lstEmailInterval.Items.Add(LngSelect.LocalisationDb.GetLng(2225)).Name = CStr(SipServerComm.NotifyInterval.Week)
        lstEmailInterval.Items.Add(LngSelect.LocalisationDb.GetLng(2226)).Name = CStr(SipServerComm.NotifyInterval.Month)
        ' An unset interval is shown and stored as Week.
        If interval = SipServerComm.NotifyInterval.NotSet Then interval = SipServerComm.NotifyInterval.Week
        meNotifyInterval = interval
        lstEmailInterval.SelectedKey = CStr(CLng(meNotifyInterval))
        chkSendEmail.Checked = isEnabled

        SetNotifyEnabled(isEnabled)

        If meNotifyInterval = SipServerComm.NotifyInterval.Week Then
            chkSendEmail.Text = LngSelect.LocalisationDb.GetLng(228) 'send mail every week
        Else
            ' For intervals other than Week, the substring "jede" in text 228 is replaced with
            ' "jeden".
            chkSendEmail.Text = LngSelect.LocalisationDb.GetLng(228).Replace("jede", "jeden")
        End If
        ' Set last, so the selection and the SetNotifyEnabled call above record no "ntfy" change.
        meNotifyInitDone = True
    End Sub

    Private Sub chkSendEmail_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkSendEmail.CheckedChanged
        SetNotifyEnabled(chkSendEmail.Checked)
    End Sub

    ''' <summary>
    ''' Ignores selections made before initialisation. Afterwards it records "ntfy" and parses the
    ''' selected key back into the enum to pick the checkbox text.
    ''' </summary>
    Private Sub lstEmailInterval_ItemSelected(ByVal sender As Object, ByVal key As Long)
        If meNotifyInitDone Then
            AddChange("ntfy")
            meNotifyInterval = CType(Convert.ToInt32(lstEmailInterval.SelectedKey), SipServerComm.NotifyInterval)
            If meNotifyInterval = SipServerComm.NotifyInterval.Week Then
                chkSendEmail.Text = LngSelect.LocalisationDb.GetLng(228) 'send mail every week
            Else
                chkSendEmail.Text = LngSelect.LocalisationDb.GetLng(228).Replace("jede", "jeden")
            End If
        End If
    End Sub

    ''' <summary>
    ''' When enabled, it reselects the stored interval if that item exists; before the worker thread
    ''' has filled the list, nothing is selected. When disabled, it blanks the list text.
    ''' </summary>
    Private Sub SetNotifyEnabled(ByVal isEnabled As Boolean)
        If isEnabled Then
            lstEmailInterval.Enabled = True
            If lstEmailInterval.Items.ContainsKey(CStr(CLng(meNotifyInterval))) Then
                lstEmailInterval.SelectItem(lstEmailInterval.Items(CStr(CLng(meNotifyInterval))), False)
            End If
        Else
            lstEmailInterval.Text = ""
            lstEmailInterval.Enabled = False
        End If
        If meNotifyInitDone Then AddChange("ntfy")
    End Sub

#End Region

    Private Sub UpdateControls()
        ' Guards the TextChanged handlers that fire when the three text boxes are filled below.
        noChng = True
        lstEmailInterval.Enabled = False
        txtTitle.Text = meSgt.Name
        txtDescription.Text = meSgt.Description
        txtComment.Text = meSgt.Comment
        ' Only a permission of at least Write lets the user edit title, description and comment.
        Dim enabled As Boolean = (meSgt.Pms >= SipServerComm.SegmentPermission.Write)
        txtTitle.Enabled = enabled
        txtDescription.Enabled = enabled
        txtComment.Enabled = enabled
        If meSgt.Id < 100000000 Then
            btnSearchList.Text = ""
        Else
            ' This placeholder text stays until UpdateDropDownSearch replaces it; if loading
            ' fails, it stays for good.
            btnSearchList.Text = "Initialize ..."
        End If
        btnSearchList.Enabled = False
        btnShowSearchList.Enabled = False
        btnOpenSearch.Enabled = False
        ' OK stays disabled until AddChange records a user edit.
        btnOK.Enabled = False

        noChng = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close ends the modal dialog without sending anything.
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        UploadToServer()
        ' The upload runs synchronously before the form is closed.
        Close()
    End Sub

#Region "Search"
    Private Sub InitSearchList()
        Dim myThread As New System.Threading.Thread(AddressOf THREAD_InitSearchList)
        myThread.Start()
    End Sub

    Private Sub THREAD_InitSearchList()
        Try
            ' meSrchList is assigned on the worker thread. Invoke is only attempted once the
            ' window handle exists, and any failure leaves the search buttons disabled.
            meSrchList = GetSearchList()
            If Me.IsHandleCreated Then
                Me.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf UpdateDropDownSearch))
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. noChng keeps the SelectedKey assignment below from counting as a
    ''' "srch" change.
    ''' </summary>
    Private Sub UpdateDropDownSearch()
        noChng = True
        btnSearchList.Items.Clear()
        ' The "<None>" entry has key "0", so GetSelSrchId returns 0 when no search is linked.
        btnSearchList.Items.Add("<None>").Name = CStr(0)
        btnSearchList.Text = "<None>"
        For Each srch As IxsaLix.Types.Search.Object In meSrchList.Values
            btnSearchList.Items.Add(srch.name).Name = srch.id.ToString
        Next
        ' The segment's current search is preselected only if it appears in the loaded list.
        If btnSearchList.Items.ContainsKey(meSgt.SearchId.ToString) Then btnSearchList.SelectedKey = meSgt.SearchId.ToString
        ' Changing the linked search needs permission 4 or higher and a licence above 4; opening a
        ' search is enabled regardless.
        If meSgt.Pms >= 4 And GLOB.User.LicenseIsHigher(4) Then
            btnSearchList.Enabled = True
            btnShowSearchList.Enabled = True
        End If
        btnOpenSearch.Enabled = True

        noChng = False
    End Sub

    ''' <summary>
    ''' Returns an empty table instead of Nothing, so UpdateDropDownSearch can always enumerate the
    ''' result.
    ''' </summary>
    Private Function GetSearchList() As Hashtable
        Dim search As New InGlobSearch.Itf
        Dim status As String
        Dim errMsg As String
        Dim searchList As Hashtable = Nothing
        status = ""
        search.Init("", CType(GLOB.User, IxsaLix.Types.KeyNameType).Id)
        searchList = search.OpenSearchList6(status)
        If searchList Is Nothing Then
            Return New Hashtable
        Else
            Return searchList
        End If
    End Function

    ''' <summary>
    ''' An empty or missing key gives 0. Keys come from search ids or the "0" of "&lt;None&gt;", so
    ''' CType sees only numeric text.
    ''' </summary>
    Private Function GetSelSrchId() As Long
        Dim iD As Long = 0
        If btnSearchList.SelectedKey IsNot Nothing AndAlso btnSearchList.SelectedKey <> "" Then iD = CType(btnSearchList.SelectedKey, Long)
        Return iD
    End Function

    Private Sub btnOpenSearch_Click(sender As Object, e As System.EventArgs) Handles btnOpenSearch.Click
        If btnSearchList.SelectedKey IsNot Nothing AndAlso btnSearchList.SelectedKey <> "" Then
            Dim iD As Long = Convert.ToInt64(btnSearchList.SelectedKey)
            ' The lookup uses an Int64 key, so "<None>" opens nothing unless the table has an
            ' entry under 0.
            If meSrchList.ContainsKey(iD) Then
                GLOB.SearchArea.ShowSearch(meSrchList(iD))
            End If
        End If
    End Sub

    Private Sub btnShowSearchList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowSearchList.Click
        Dim frm As New FormSegmentSearch
        frm.ShowDialog(meSrchList, GetSelSrchId())
        If frm.IsOK Then
            ' The chosen id is written straight into the segment object before any upload, and the
            ' dropdown is synced to it.
            meSgt.SearchId = frm.SelectedId
            btnSearchList.SelectedKey = meSgt.SearchId.ToString
            AddChange("srch")
        End If
    End Sub

    ''' <summary>
    ''' The three text handlers also fire when UpdateControls fills the boxes; noChng and the later
    ''' clearing of chngList keep those from counting.
    ''' </summary>
    Private Sub txtTitle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.TextChanged
        AddChange("tit")
    End Sub

    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        AddChange("dsc")
    End Sub

    Private Sub txtComment_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.TextChanged
        AddChange("cmt")
    End Sub

    Private Sub btnSearchList_ItemSelected(ByVal sender As Object, ByVal key As Long) Handles btnSearchList.ItemSelected
        AddChange("srch")
    End Sub

    Private Sub cmboBxFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmboBxFilter.SelectedIndexChanged
        AddChange("filter")
    End Sub

    ''' <summary>
    ''' Works on the first selected row, not on e.RowIndex. It finds the user through the id in
    ''' column 6, and columns 0 and 5 hold the observe and mail flags.
    ''' </summary>
    Private Sub lstUsrObs_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles lstUsrObs.CellContentClick
        If lstUsrObs.SelectedRows.Count > 0 Then
            For Each user As IxsaLix.Types.User In meUsrLst
                If user.Id = lstUsrObs.SelectedRows(0).Cells(6).Value Then
                    'ObsCheck
                    If lstUsrObs.SelectedRows(0).Cells(0).Value = False And lstUsrObs.SelectedRows(0).Cells(5).Value = True Then 'if ObsCheck false then MailCheck  also false
                        If e.ColumnIndex = 0 Then
                            lstUsrObs.SelectedRows(0).Cells(5).Value = False
                        ElseIf e.ColumnIndex = 5 Then
                            lstUsrObs.SelectedRows(0).Cells(0).Value = True
                        End If
                    ElseIf lstUsrObs.SelectedRows(0).Cells(0).Value = True And lstUsrObs.SelectedRows(0).Cells(5).Value = False Then 'Wenn Obscheck true dann Mailcheck auch wieder true
                        If e.ColumnIndex = 0 Then
                            lstUsrObs.SelectedRows(0).Cells(5).Value = True
                        ElseIf e.ColumnIndex = 5 Then
                        End If
                    End If

                    ' Column 7 marks the row for UploadToServer. Once set, it stays True even if
                    ' the flags return to their loaded values, and that row is sent again.
                    If user.FamObsActive <> lstUsrObs.SelectedRows(0).Cells(0).Value Or user.FamObsMailActive <> lstUsrObs.SelectedRows(0).Cells(5).Value Then
                        lstUsrObs.SelectedRows(0).Cells(7).Value = True
                        AddChange("famObs")
                        Exit For
                    End If
                    Exit For
                End If

            Next
        End If

    End Sub
#End Region

#Region "Upload"
    ''' <summary>
    ''' Does nothing while noChng is True; otherwise it records the key once and enables OK.
    ''' </summary>
    Private Sub AddChange(ByVal nme As String)
        If noChng = False Then
            If chngList.Contains(nme) = False Then chngList.Add(nme)
            btnOK.Enabled = True
        End If
    End Sub

    Private Sub UploadToServer()
        Dim dbMsg As String = ""

        Dim titChg As Boolean = chngList.Contains("tit")
        ' Description and comment share one flag because SetSegmentDetails always sends both
        ' texts.
        Dim dscChg As Boolean = chngList.Contains("dsc") Or chngList.Contains("cmt")
        Dim srchChg As Boolean = chngList.Contains("srch")
        Dim filterChg As Boolean = chngList.Contains("filter")
        ' Only these four keys trigger the segment-level call; "ntfy" and "famObs" are handled
        ' separately below.
        Dim chg As Boolean = titChg Or dscChg Or srchChg Or filterChg


        If chg = True Then
            ' A filter change needs the segment-level call, because the per-user calls below send
            ' it only for users whose observation is on.
            If meSegmentList.SetSegmentDetails(meSgt.Id, False, titChg, dscChg, True, srchChg, False, txtTitle.Text, False, txtComment.Text, txtDescription.Text, GetActFilterId(), GetSelSrchId(), 0, "") = True Then
                ' Clears the observed flag first; the per-user loop below sets it again if any
                ' sent user has observation active.
                meSgt.IsObservated = False
            Else
                'Fehler Änderungen nicht gesichert
            End If
        End If

        If chngList.Contains("ntfy") Then
            Dim interval As SipServerComm.NotifyInterval
            ' The interval comes from the list's selected key, parsed the same way as in
            ' lstEmailInterval_ItemSelected.
            interval = CType(Convert.ToInt32(lstEmailInterval.SelectedKey), SipServerComm.NotifyInterval)
            GLOB.Server.SetSegmentNotify(meSgt.Id, chkSendEmail.Checked, interval)
        End If

        If chngList.Contains("famObs") Then
            ' MultiSelect and SelectAll are used so that SelectedRows walks the grid's rows;
            ' single selection is restored at the end.
            lstUsrObs.MultiSelect = True
            lstUsrObs.SelectAll()
            For idx = 0 To lstUsrObs.SelectedRows.Count - 1
                ' Only rows whose column 7 marker is True are sent; each is matched to its user
                ' through column 6.
                If Not lstUsrObs.SelectedRows(idx) Is Nothing And lstUsrObs.SelectedRows(idx).Cells(7).Value = True Then
                    For Each user In meUsrLst
                        If user.Id = lstUsrObs.SelectedRows(idx).Cells(6).Value Then
                            user.FamObsActive = lstUsrObs.SelectedRows(idx).Cells(0).Value
                            user.FamObsMailActive = lstUsrObs.SelectedRows(idx).Cells(5).Value
                            ' One call per marked user, with that user's id and flags. A failure
                            ' shows a dialog with the message in dbMsg but does not stop the loop.
                            If meSegmentList.SetSegmentDetails(meSgt.Id, True, titChg, dscChg, False, srchChg, user.FamObsActive, txtTitle.Text, user.FamObsMailActive, txtComment.Text, txtDescription.Text, GetActFilterId(), GetSelSrchId(), user.Id, dbMsg) = False Then
                                Dim dlgBox As New IxsaLix.Forms.DialogBox
                                Dim btns As Control() = New Control() {dlgBox.Buttons.OK}
                                dlgBox.ShowDialog(vbNewLine & "failed to create observation" & vbNewLine & "user: " & user.Name & vbNewLine & "error: " & dbMsg, "", btns)

                            End If
                            If user.FamObsActive = True Then meSgt.IsObservated = True

                            ' The marker is cleared once the row has been processed, whether or
                            ' not the call succeeded.
                            lstUsrObs.SelectedRows(idx).Cells(7).Value = False
                            Exit For
                        End If
                    Next
                End If
            Next
            lstUsrObs.MultiSelect = False
        End If
    End Sub


    ''' <summary>
    ''' Returns the key whose text equals the combo's selected item, with key -1 mapped to 0, and
    ''' returns 0 when nothing matches. With {-1:"A", 7:"B"}, selecting "A" gives 0 and "B" gives 7.
    ''' For an empty table the loop never runs and the function returns the Long default, 0.
    ''' </summary>
    Private Function GetActFilterId() As Long
        Dim actFilterId As Long = 0
        For idx As Integer = 0 To filterLst.Count - 1
            If filterLst(filterLst.Keys()(idx)) = cmboBxFilter.SelectedItem Then
                actFilterId = filterLst.Keys()(idx)
                If actFilterId = -1 Then actFilterId = 0
                Return actFilterId
            Else
                If idx = filterLst.Count - 1 Then Return actFilterId
            End If
        Next
    End Function
#End Region

#Region "FamilyMonitoring"
    ''' <summary>
    ''' Row columns are 0 observe, 1 name, 2 surname, 3 first name, 4 e-mail, 5 mail, 6 user id and
    ''' 7 the change marker, which starts as False.
    ''' </summary>
    Private Sub InitObsList()

        lstUsrObs.Columns(1).HeaderText = LngSelect.LocalisationDb.GetLng(1649) 'usrnme
        lstUsrObs.Columns(2).HeaderText = LngSelect.LocalisationDb.GetLng(1480) 'pnme
        lstUsrObs.Columns(3).HeaderText = LngSelect.LocalisationDb.GetLng(1481) 'name
        lstUsrObs.Columns(5).HeaderText = LngSelect.LocalisationDb.GetLng(1651) 'notify

        ''fill the Obs List
        For Each usr As IxsaLix.Types.User In meUsrLst
            ' Users without active observation have their FilterId set to -1 on the shared user
            ' object.
            If usr.FamObsActive = False Then usr.FilterId = -1
            lstUsrObs.Rows.Add(usr.Id, New Object() {usr.FamObsActive, usr.Name, usr.SurName, usr.PreName, usr.Email, usr.FamObsMailActive, usr.Id, False})
        Next
        lstUsrObs.Sort(lstUsrObs.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

        ' Only the observe and mail checkbox columns stay editable.
        For idx1 As Integer = 1 To 4
            lstUsrObs.Columns(idx1).ReadOnly = True
        Next
        lstUsrObs.Columns(0).ReadOnly = False 'obs active
        lstUsrObs.Columns(5).ReadOnly = False 'mail active

    End Sub
#End Region

    ''' <summary>
    ''' Every row starts on "none", the first of the three combo items. EditOnEnter opens the combo
    ''' as soon as the user enters the cell.
    ''' </summary>
    Private Sub InitUserPmsList()

        colPms.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        colPms.MaxDropDownItems = 3
        colPms.Items.AddRange(New Object() {"none", _
                                          "read", _
                                          "write"})

        For Each usr As IxsaLix.Types.User In meUsrLst
            lstUsrPms.Rows.Add(usr.Id, New Object() {usr.Name, usr.SurName, usr.PreName, usr.Email, colPms.Items(0), usr.Id})
        Next

        lstUsrPms.Sort(lstUsrPms.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        lstUsrPms.Columns(4).DataGridView.EditMode = DataGridViewEditMode.EditOnEnter

        For idx1 As Integer = 0 To 3
            lstUsrPms.Columns(idx1).ReadOnly = True
        Next
        lstUsrPms.Columns(4).ReadOnly = False

    End Sub

#Region "Get All Users And Filter"
    ''' <summary>
    ''' Wraps the server call. Any exception returns False and leaves userTypes at its previous
    ''' value; filterLst and actFilterId are passed straight through to the inner call.
    ''' </summary>
    Public Function GetAllUsrAndFilter(usrId As Long, usrPw As String, sgtId As Long, ByRef userTypes As IxsaLix.Types.User(), _
                                        ByRef filterLst As Hashtable, ByRef actFilterId As Long) As Boolean
        Dim sgtOs As New SipServerComm.ServerSegmentDetail(New SipServerComm.SimpleInterface)
        Try
            userTypes = sgtOs.GetAllUsrAndFilter(usrId, usrPw, sgtId, filterLst, actFilterId)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Filter"
    Private Sub txtFilterLstUsrPms_TextChanged(sender As Object, e As EventArgs) Handles txtFilterLstUsrPms.TextChanged
        ' The permission grid searches columns 0 to 3, while the observation grid searches columns
        ' 1 to 4, skipping the checkbox column.
        Filter(txtFilterLstUsrPms.Text.Trim.ToLower, lstUsrPms, New Integer() {0, 1, 2, 3})
    End Sub

    Private Sub txtFilterLstObs_TextChanged(sender As Object, e As EventArgs) Handles txtFilterLstObs.TextChanged
        Filter(txtFilterLstObs.Text.Trim.ToLower, lstUsrObs, New Integer() {1, 2, 3, 4})
    End Sub
    ''' <summary>
    ''' Hides every row whose four given cells lack the filter text; the comparison trims and
    ''' ignores case. An empty filter shows all rows, because every string contains "". For "mei", a
    ''' row with surname "Meier" stays visible.
    ''' </summary>
    Private Sub Filter(val As String, ByRef lst As IxsaLix.Controls.SipExtendedView, idx As Integer())
        Dim vis As Boolean
        For Each r As IxsaLix.Controls.SipViewRow In lst.Rows
            Dim rowTxt() As String = New String() {CStr(r.Cells(idx(0)).Value), CStr(r.Cells(idx(1)).Value), CStr(r.Cells(idx(2)).Value), CStr(r.Cells(idx(3)).Value)}
            vis = False
            For Each txt As String In rowTxt
                If txt.Trim.ToLower.Contains(val) Then
                    vis = True
                    Exit For
                End If
            Next
            r.Visible = vis
        Next
    End Sub
#End Region


    Private Sub btnFilterLink_Click(sender As Object, e As EventArgs) Handles btnFilterLink.Click
        Try
            ' Opens the portal page with the UI language and the user name as query parameters;
            ' errors are shown in a message box.
            Process.Start("https://www.portal.example/index.aspx?lang=" & GLOB.LocalOptions.Language.ToLower & "&ab=an&action=ObsOver&user=" & CType(GLOB.User, IxsaLix.Types.KeyNameType).Name)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns off observation and mail for every user. The second AddChange is harmless because keys
    ''' are stored only once.
    ''' </summary>
    Private Sub btnSelectUsrObsLst_Click(sender As Object, e As EventArgs) Handles btnSelectUsrObsLst.Click
        SetAllObs(False)
        AddChange("famObs")
    End Sub

    ''' <summary>
    ''' Only rows whose flags differ from val are changed and marked in column 7, so rows that
    ''' already match are not re-sent.
    ''' </summary>
    Private Sub SetAllObs(val As Boolean)
        For Each r As DataGridViewRow In lstUsrObs.RowsOrg
            If r.Cells(0).Value <> val Or r.Cells(5).Value <> val Then
                r.Cells(0).Value = val
                r.Cells(5).Value = val
                r.Cells(7).Value = True
            End If
        Next
        AddChange("famObs")
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' The option key ends in the uppercased language code, for example "G_Lnk_Help_SgtObs_EN".
        NavigateURL(GLOB.Options.ValStr("G_Lnk_Help_SgtObs_" & LngSelect.LocalisationDb.SelectedLng.ToUpper))
    End Sub

    Private Sub NavigateURL(ByVal inUrl As String)
        Try
            System.Diagnostics.Process.Start(inUrl)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub lstUsrPms_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles lstUsrPms.EditingControlShowing
        Dim cmbBox As ComboBox = CType(e.Control, ComboBox)
        If cmbBox IsNot Nothing Then
            ' Removing the handler before adding it keeps a reused editing combo from being
            ' subscribed twice.
            RemoveHandler cmbBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            AddHandler cmbBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
        End If
    End Sub

    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Rebuilds the label with one sentence per line, splitting at "." and re-adding it after each
    ''' trimmed part. "A. B." becomes "A." and "B." on two lines. Blank parts are skipped, and on an
    ''' exception the original text is restored.
    ''' </summary>
    Private Sub InitObsTxt()
        Dim inTxt As String = lblObsTxt.Text
        Try
            Dim lines() As String = lblObsTxt.Text.Split(".")
            lblObsTxt.Text = ""
            For idx As Integer = 0 To lines.Length - 1
                If lines(idx).Trim <> "" Then
                    If idx = 0 Then
                        lblObsTxt.Text = lines(idx).Trim & "."
                    Else
                        lblObsTxt.Text = lblObsTxt.Text & vbNewLine & lines(idx).Trim & "."
                    End If

                End If
            Next
        Catch ex As Exception
            lblObsTxt.Text = inTxt
        End Try
    End Sub

End Class
