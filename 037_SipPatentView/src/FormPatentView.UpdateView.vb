' Shows a single patent document in a form that is reused: it is hidden when closed, not disposed.
' UpdateView resets the controls and, under a lock, records the new document and replaces the
' background ViewHandler, then starts that handler. The handler reports results through ViewEvent.
' ViewHandler_ViewEvent drops events from replaced handlers by comparing IDs, and passes the rest
' by event type to setter pairs that move the work onto the UI thread through Invoke or DoInvoke.
' Full-text rendering goes through meFullTextHandler under its lock. meScrollPos is captured
' before each re-render and applied again when the RTF is set.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Threading
Imports SIP.Types
Imports System.Data.SqlServerCe
Imports SIP.Caching
Imports Microsoft.Win32

Imports SipServerComm
Imports IxsaLix.Types
Imports IxsaLix.Controls
Imports IxsaLix.Forms

Imports LngSelect
Imports GlobMain
Imports IxsaLix.Diagnostics
Imports IxsaLix.Diagnostics.ErrorReporting
Imports IxsaLix.SipHelper
Imports SIPTerms

Imports SIPCitationTree
Imports SIPFamilyChart

Imports System.Windows.Forms.Integration
Imports BELTETO.TextHighlighting

Partial Public Class FormPatentView
    Inherits SipSimpleForm

#Region "Properties"
    ''' <summary>
    ''' Returns the member id that UpdateView last took from the displayed patent. Shadows hides the
    ''' base class member of the same name.
    ''' </summary>
    Public Shadows ReadOnly Property MemId() As Long
        Get
            Return meMemId
        End Get
    End Property

    ''' <summary>
    ''' Key input handed over by a host. Nothing means the form uses the base class key input.
    ''' </summary>
    Private meHostKeyInput As SipFormKeyInput = Nothing

    ''' <summary>
    ''' The key state that the host hands over (Itf.SetKeyInput); until then the form's own.
    ''' </summary>
    Public Shadows Property KeyInput() As SipFormKeyInput
        Get
            ' Falls back to the form's own key input until a host has set one.
            If meHostKeyInput Is Nothing Then Return MyBase.KeyInput
            Return meHostKeyInput
        End Get
        Set(ByVal value As SipFormKeyInput)
            ' Assigning Nothing switches back to the base class key input.
            meHostKeyInput = value
        End Set
    End Property
#End Region
#Region "Form Eventhandler"
    ''' <summary>
    ''' Split settings are reloaded each time the form becomes visible at runtime, so the form picks
    ''' up the last saved layout when it is shown again after being hidden. The designer is skipped.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Not Me.DesignMode AndAlso Me.Visible Then
            LoadSplitSettings()
        End If
    End Sub
    Private Sub FormPatentView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' noSplitSave stays True for the whole load and is cleared only at the end of this
        ' handler, together with meFormLoadReady.
        Me.noSplitSave = True
        ' GetHicon creates an unmanaged icon handle that Icon.FromHandle does not own. The form
        ' keeps a clone, and the handle is released with DestroyIcon after the temporary icon has
        ' been disposed.
        Dim hIcon As IntPtr = My.Resources.patentView.GetHicon
        Using tmpIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
            Me.Icon = CType(tmpIcon.Clone(), System.Drawing.Icon)
        End Using
        IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)
        Me.Text = LngSelect.ExtendedInterface.DetailsView

        tMnuBackground = New SipControlBackGround(pnlBottomBar)

        'Init FullText handler
        meFullTextHandler = New FullTextHandler

#If confVersion < 3 Then
        tabAddFld.MakeHeaderFlat = True
#End If
        tabAddFld.InitServer(Glob.User.Id)
        Me.SetDocCmtAddFldChange(False, True)

        InitControlText()

        'Init special controls, e.g. FullText control
        InitFullTextControl()

        'initialize drop down menus
        InitViewMenu()
        InitToolsMenu()

        'Enable automatic simple search
        txtPatentInfo.SimpleSearchEnabled = True

        ' The bit test is true only when the SearchByColon flag is missing. If the license
        ' contains the flag, And returns exactly the flag value, the two sides are equal and both
        ' buttons keep their designer state.
        If (Glob.User.License And CInt(SipLicense.SearchByColon)) <> CInt(SipLicense.SearchByColon) Then
            btnCheck.Visible = True
            If Glob.User.TreeId = 0 Then
                btnDocComment.Visible = False
            End If
        End If

        btnShowDocCmt.Visible = True

        If LicenceInfo.LicenceInfo.IsPremium Then
            btnKeywordsMenu.Visible = True
        Else
            btnKeywordsMenu.Visible = False
        End If

        ' The loading circle is hidden in both branches. Only the visibility of the translation
        ' button depends on the user setting.
        If Glob.User.OnDemandTranslationActive Then
            btnTranslation.Visible = True
            Me.HostLoadingCircle.Visible = False
        Else
            btnTranslation.Visible = False
            Me.HostLoadingCircle.Visible = False
        End If

        ' Full-text events go through the same dispatcher. The stale-ID filter there only applies
        ' when the sender is a ViewHandler.
        AddHandler meFullTextHandler.ViewEvent, AddressOf ViewHandler_ViewEvent


        AddHandler Glob.DocLinkBrowser.LinkListChanged, AddressOf DocLinkBrowser_LinkListChanged

        Me.noSplitSave = False
        meFormLoadReady = True

        btnShowAllImgBtn = picImage.btnShowAllBtn
        btnShowAllImgBtn.ToolTip = Glob(2561)
    End Sub

    Private Sub InitControlText()
        ViewToolStripMenuItem.Text = Glob(994)
        ToolsToolStripMenuItem.Text = Glob(1001)

        lblPub.Text = FirstCharUp(LngSelect.ExtendedInterface.Published) & ":"
        lblFiled.Text = LngSelect.ExtendedInterface.Filed & ":"
        lblApplicant.Text = LngSelect.ExtendedInterface.Applicant & ":"
        lblInventor.Text = LngSelect.ExtendedInterface.Inventor & ":"
        lblOpposition.Text = LngSelect.ExtendedInterface.Opposition & ":"

        btnCheck.Text = LngSelect.ExtendedInterface.[Select]
        btnRead.Text = LngSelect.ExtendedInterface.Read
        btnNotRel.Text = LngSelect.ExtendedInterface.NotRelevant
        btnUp.Text = LngSelect.ExtendedInterface.Previous
        btnDown.Text = LngSelect.ExtendedInterface.Next
    End Sub

    ''' <summary>
    ''' The input must contain at least one character, because Substring(0, 1) raises on an empty
    ''' string. For example, "published" becomes "Published".
    ''' </summary>
    Private Function FirstCharUp(ByVal inStr As String) As String
        Return inStr.Substring(0, 1).ToUpper & inStr.Substring(1)
    End Function

    'InitFullTextControl
    'inits the FullTexBox
    Private Sub InitFullTextControl()
        ' Uses an ShRtfBox with formatting disabled. Its SomethingChanged event triggers
        ' ReShowFullText, which keeps the current scroll position and renders the full text again.
        txtPatentInfo.Init("", GetType(ShRtfBox), False)
        txtPatentInfo.ScrollBars = SipFlatTextBox.SipScrollBars.Vertical
        txtPatentInfo.BackColor = Color.White
        txtPatentInfo.AutomatikScrollManagment = False
        txtPatentInfo.DrawBorder = False
        CType(txtPatentInfo.TextBox, ShRtfBox).TextFormattingEnabled = False
        AddHandler CType(txtPatentInfo.TextBox, ShRtfBox).SomethingChanged, AddressOf ReShowFullText
    End Sub

    'FormPatentView_FormClosing
    'hide the form, if its closed
    Private Sub FormPatentView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Split settings are saved before the close is cancelled. Because the instance stays
        ' alive, it can be shown again and is filled with the next UpdateView.
        SaveSplitSettings()
        e.Cancel = True
        Me.HostLoadingCircle.Visible = False
        Me.Visible = False
    End Sub

#End Region
#Region "UpdateView Methods"
    'UpdateView
    'updates format view with docID and memID
    'raises a method to update all controls int form like, family table, fulllinntext , invnetor, applicant and ipc table
    Public Sub UpdateView(ByVal vp As ViewParameter)
        ' The comment box, the additional fields and the three search buttons are reset first. The
        ' search buttons stay disabled until THREAD_AddListItems finds a searchable entry for the
        ' new document.
        Try
            tabAddFld.Clear()
            txtDocCmt.Text = ""
            Me.SetDocCmtBtnChecked(False)
            Me.SetDocCmtAddFldChange(False, True)
            Me.SetDocCmtAddFldChange(False, False)
            btnCheck.SetChecked(vp.IsSelected, False)
            Me.SetSearchButtonEnabled(False, btnInvToSarch)
            Me.SetSearchButtonEnabled(False, btnAppToSarch)
            Me.SetSearchButtonEnabled(False, btnIPCToSarch)
            ' A minimized form is restored so the new document is actually shown.
            If Me.WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Normal
            End If

            'lock th view member for updating and creating new handler
            Me.SetHasLink(New SetHasLinkVal(False))
            ' The view counter, the ids, the scroll reset and the handler replacement change
            ' together under this lock, so other code that locks the form never sees a mix of the
            ' old and new document.
            SyncLock Me
                meViewId += 1 'ensure that no old handle puts any data into controls
                meDocId = vp.Patent.DocId
                meMemId = vp.Patent.MemId
                meScrollPos = 0
                Me.SetReadNotRel(vp.Patent.MemId, vp.IsRead, vp.IsNotRelevant)
                ' Replaces the handler while still inside the lock, so any event that arrives
                ' afterwards can be checked against the new handler ID.
                Me.CreateNewHandler()

                Me.LoadDocCmtStat()

                ' The full text is passed both in the first and in the third position, with the
                ' title and abstract in between. The remaining four arguments are empty strings.
                KeyWords.Itf.SetText(vp.FullTextLG, vp.Title, vp.FullTextLG, vp.Abstract, "", "", "", "")

            End SyncLock
            ' Starts loading outside the lock. The handler receives the shared meFullText,
            ' meFamily and meClickHandler objects, which later events and re-renders read.
            meViewHandler.Start(vp, meFullText, meFamily, meClickHandler, meMemId, True)

        Catch ex As Exception
            ' Errors are reported and not rethrown, so a failed update leaves the form open with
            ' whatever was already reset.
            ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Detaches the old handler before cancelling it, so late events from that handler never reach
    ''' the dispatcher. The new handler takes the last sort column, and it also takes the sort
    ''' direction when mSortOrder holds one for that column.
    ''' </summary>
    Private Sub CreateNewHandler()
        Try
            If Not meViewHandler Is Nothing Then
                RemoveHandler meViewHandler.ViewEvent, AddressOf Me.ViewHandler_ViewEvent
                meViewHandler.CancelAsync()
                meViewHandler = Nothing
            End If
            meViewHandlerID += 1
            meViewHandler = New ViewHandler(meViewHandlerID)
            meViewHandler.LastSortCol = meLastSortCol
            If mSortOrder.ContainsKey(CType(meLastSortCol, Integer)) Then
                meViewHandler.LastSortDirection = mSortOrder.Item(CType(meLastSortCol, Integer))
            End If
            AddHandler meViewHandler.ViewEvent, AddressOf Me.ViewHandler_ViewEvent
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Stale results are dropped here. For example, if handler 3 has been replaced by handler 4,
    ''' meViewHandlerID is 4 and every event sent by handler 3 returns early. The accepted ID is
    ''' passed on to SetImagePage.
    ''' </summary>
    Private Sub ViewHandler_ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)
        Dim id As Integer
        Try
            id = meViewHandlerID
            If TypeOf (sender) Is ViewHandler Then
                id = CType(sender, ViewHandler).ID
                If id <> meViewHandlerID Then
                    Exit Sub
                End If
            End If

            ' Each event type carries a matching value class. The value is cast to that class
            ' before it is handed to the setter.
            If t = EventType.TextChange Then
                SetControlText(CType(v, TextChangeValue))
            ElseIf t = EventType.RTFChange Then
                SetRTF(CType(v, TextChangeValue))
            ElseIf t = EventType.Clear Then
                ClearControl(CType(v, TextChangeValue))
            ElseIf t = EventType.List Then
                AddListItems(CType(v, ListAddValue))
            ElseIf t = EventType.DocNo Then
                SetDocNo(CType(v, DocNoValue))
            ElseIf t = EventType.FullText Then
                SetFullText(CType(v, FullTextChangeValue))
            ElseIf t = EventType.GetText Then
                GetControlText(CType(v, TextChangeValue))
            ElseIf t = EventType.SetImage Then
                SetImagePage(CType(v, ImageChangeValue), id)
            ElseIf t = EventType.PagesLoaded Then
                SetPages(CType(v, PagesLoadedValue))
            ElseIf t = EventType.Progress Then
                SetProg(CType(v, ProgressValue))
            ElseIf t = EventType.ActImage Then
                SetActImage(CType(v, ImageChangeValue))
            ElseIf t = EventType.SetPDFEnabled Then
            ElseIf t = EventType.DocNoIco Then
                SetDocNoIco(CType(v, DocNoIcoValue))
            ElseIf t = EventType.SetTransButton Then
                SetTransButton(CType(v, SetTransButtonValue))
            ElseIf t = EventType.SetTransStatus Then
                SetTranslationStatus(CType(v, SetTransStatusValue))
            ElseIf t = EventType.SetDocCmtStat Then
            ElseIf t = EventType.SetHasLink Then
                SetHasLink(CType(v, SetHasLinkVal))
            ElseIf t = EventType.MemStat Then
                Dim msv As MemStatValue
                msv = CType(v, MemStatValue)
                ' Invoke blocks the raising thread until SetReadNotRel has run on the UI thread.
                ' The current meMemId is used and not an id from the event.
                Me.Invoke(New IxsaLix.Handlers.ThreeParameterHandler(AddressOf SetReadNotRel), meMemId, msv.IsRead, msv.IsNotRel)
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub


#End Region

#Region "UpdateFullText"

    ''' <summary>
    ''' Renders the full text that a handler has delivered.
    ''' </summary>
    Private Sub SetFullText(ByVal f As FullTextChangeValue)
        UpdateFulltext(f.FullText)
    End Sub


    ''' <summary>
    ''' Captures the scroll position first, so the rebuilt text returns to the same spot.
    ''' </summary>
    Public Sub ReShowFullText()
        meScrollPos = txtPatentInfo.ScrollPosition
        UpdateFulltext(meFullText)
    End Sub


    'UpdateFulltextTextBox
    'updates all fields inside the fulltextTextBox
    Private Sub UpdateFulltext(ByVal inFT As FullTextInfo)

        ' The lock serializes full-text updates that come from handler events and from the text
        ' box's own SomethingChanged event.
        SyncLock meFullTextHandler
            Try
                meFullTextHandler.Update(inFT, txtPatentInfo.TextBox)
            Catch ex As Exception
                ReportError(ex)
            End Try
        End SyncLock
    End Sub


#End Region


#Region "UpdateFamilyTable"
    'UpdateFamilyTable
    'raises a method to update the family table
    Public Sub UpdateFamilyTable(loadFromServer As Boolean)
        ' True makes the handler fetch the family from the server. False only re-sorts the family
        ' data already loaded.
        If loadFromServer Then
            meScrollPos = txtPatentInfo.ScrollPosition
            meViewHandler.LoadFamilyFromServer()
        Else
            ' Calls the private overload without arguments, which re-sorts the local family data.
            UpdateFamilyTable()
        End If

    End Sub
    'for a better performance, this methode was renamed, to use it as when a new family Inforation arrives from the server
    Private Sub UpdateFamilyTable()
        ' When a direction is stored for the last sort column, it is passed on. Otherwise the
        ' handler's single-argument overload decides. Nothing happens before the first handler
        ' exists.
        meScrollPos = txtPatentInfo.ScrollPosition
        If Not meViewHandler Is Nothing Then
            If mSortOrder.ContainsKey(CType(meLastSortCol, Integer)) Then
                meViewHandler.UpdateFamilyTable(CType(meLastSortCol, Integer), mSortOrder.Item(CType(meLastSortCol, Integer)))
            Else
                meViewHandler.UpdateFamilyTable(CType(meLastSortCol, Integer))
            End If
        End If
    End Sub
#End Region

#Region "Update Doc Comment Btn Status"
    Public Sub UpdateDocCmtStat()
        ' Expects that UpdateView has already created meViewHandler.
        meViewHandler.LoadDocCmtStatus()
    End Sub

    'UpdateComment
    'Updates the comment field
    Public Sub UpdateComment(ByVal newCmt As String)
        ' The comment is always stored in meFullText. The text is only rendered again when the
        ' comment section is expanded. Otherwise the comment appears when that section is next
        ' rendered.
        meScrollPos = txtPatentInfo.ScrollPosition
        meFullText.SetText(newCmt, FullTextType.Comment)
        If meFullText.GetExpanded(FullTextType.Comment) Then
            UpdateFulltext(meFullText)
        End If
    End Sub



#End Region
#Region "Set Top Controls"
    'SetDocNoIco
    'sets the top LS icon
    Private Sub SetDocNoIco(ByVal d As DocNoIcoValue)
        Me.SetDocNoIco(d.Value, d.Icon, d.Text)
    End Sub
    'SetDocNoIco, (invoke)
    'sets the top LS icon
    Private Sub SetDocNoIco(ByVal val As Long, ByVal ico As Image, ByVal text As String)
        Me.DoInvoke(New IxsaLix.Handlers.ThreeParameterHandler(AddressOf INVOKE_SetDocNoIco), val, ico, text)
    End Sub
    'SetDocNoIco, (invoke), (threadsafe)
    'sets the top LS icon
    Private Sub INVOKE_SetDocNoIco(ByVal val As Long, ByVal ico As Image, ByVal text As String)
        ' With an icon, the panel becomes 3 pixels wider than the image and gets the tooltip.
        ' Without one, a width of 0 collapses the panel.
        If Not ico Is Nothing Then
            pnlDocNoIco.Width = ico.Width + 3
            pnlDocNoIco.Image = ico
            toolTipLs.SetToolTip(pnlDocNoIco, text)
        Else
            pnlDocNoIco.Width = 0
            pnlDocNoIco.Image = Nothing
        End If

    End Sub
    'SetDocNo
    'calls SetDocNoText and SetLSButton
    Private Sub SetDocNo(ByVal d As DocNoValue)
        ' A single DocNo event updates both the number text and the legal-status icons.
        Me.SetDocNoText(d)
        Me.SetLSButton(d)
    End Sub

    'SetLSButton
    'Set icon on the ls button 
    '### called by ##
    'ViewHandler_ViewEvent
    Private Sub SetLSButton(ByVal d As DocNoValue)
        ' Invoke runs the update on the UI thread and blocks the caller until it has finished.
        picLegStat.Invoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf INVOKE_SetLSButton), d)
    End Sub
    'SetLSButton,(threadsafe)
    'Invoked, Set icon for the ls button
    '### called by ##
    'SetLSButton
    Private Sub INVOKE_SetLSButton(ByVal d As DocNoValue)
        ' The "itmLS" menu item and the picture box show the same legal-status image.
        CType(ToolsToolStripMenuItem, SipDropDownButton).Items("itmLS").Image = Glob.GetLSImage(d.Ls)
        picLegStat.Image = Glob.GetLSImage(d.Ls)
        toolTipLs.SetToolTip(picLegStat, SipPatentMember.GetLsName(d.Ls))
    End Sub

    'SetDocNoText
    'sets the Full DocNo in txtDocNo
    Private Sub SetDocNoText(ByVal d As DocNoValue)
        Me.txtDocNo.Invoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf INVOKE_SetDocNoText), d)
    End Sub
    'SetDocNoText, (threadsafe)
    'sets the Full DocNo in txtDocNo
    Private Sub INVOKE_SetDocNoText(ByVal d As DocNoValue)
        ' Measures the full number in Verdana 9 with a practically unlimited layout box and adds
        ' 10 pixels. For example, a width of 120.4 gives CInt(130.4) = 130.
        Using g As System.Drawing.Graphics = Me.txtDocNo.CreateGraphics, f As New Font("Verdana", 9)
            Dim itmSize As System.Drawing.SizeF = g.MeasureString(d.FullDocNo, f, New SizeF(1000000.0!, 1000000.0!))
            Me.txtDocNo.Width = CInt(itmSize.Width + 10)
        End Using
        txtDocNo.Text = d.FullDocNo
    End Sub
#End Region
#Region "Add Items to the list, protect no list"
    'AddListItems
    'Adds items to the list
    Private Sub AddListItems(ByVal l As ListAddValue)
        Me.DoInvoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf THREAD_AddListItems), l)
    End Sub

    'AddListItems
    'Adds items to the list
    Private Sub THREAD_AddListItems(ByVal l As ListAddValue)

        Try
            Dim ctrl As Control = Nothing
            Dim foundValidSearch As Boolean = False
            ' Any resolved list control is treated as a SipDropDownButton. A control of another
            ' type raises a cast error inside the Try, which is reported.
            If GetControl(l.Control, ctrl) Then

                Dim ctrlDrpDwnButn As SipDropDownButton = CType(ctrl, SipDropDownButton)

                ctrlDrpDwnButn.Enabled = True
                For Each s As KeyValuePair(Of Long, String) In l.List
                    ' Each item name is the text of its key, which is what the selection lookup
                    ' below uses. A key greater than 0 counts as searchable. For example, the list
                    ' {0: "n/a", 12: "Smith"} sets foundValidSearch.
                    ctrlDrpDwnButn.Items.Add(s.Value).Name = s.Key.ToString
                    If s.Key > 0 Then
                        foundValidSearch = True
                    End If
                Next
                ' The selection is applied only when an item with the selected key exists.
                If ctrlDrpDwnButn.Items.ContainsKey(l.Selected.ToString) Then
                    ctrlDrpDwnButn.SelectItem(ctrlDrpDwnButn.Items(l.Selected.ToString), False)
                End If
                If Glob.User.LicenseIsHigher(SipLicense.NoColon) Then 'Limitation: hier muss man anpassen, weil eine doppelte Free-Lizenz herrscht

                    ' Only the search button of the list that was filled is enabled, and only when
                    ' that list had a searchable key.
                    If foundValidSearch Then
                        If ctrlDrpDwnButn Is lstApplicant Then
                            Me.SetSearchButtonEnabled(True, btnAppToSarch)
                        End If
                        If ctrlDrpDwnButn Is lstInventor Then
                            Me.SetSearchButtonEnabled(True, btnInvToSarch)
                        End If
                        If ctrlDrpDwnButn Is lstIpc Then
                            Me.SetSearchButtonEnabled(True, btnIPCToSarch)
                        End If
                    End If
                End If


            End If
        Catch ex As System.Exception
            ReportError(ex)
        End Try
    End Sub
#End Region

#Region "Set Control Text and Text color"
    'SetControlText
    'Sets the Text of all contorls in the form
    Private Sub SetControlText(ByVal t As TextChangeValue)
        ' DoInvoke moves the update onto the UI thread.
        Me.DoInvoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf INVOKE_SetControlText), t)
    End Sub
    'SetControlText, (threadsafe), (invoked)
    'Sets the Text of all contorls in the form
    Private Sub INVOKE_SetControlText(ByVal t As TextChangeValue)
        Try
            Dim ctrl As Control = Nothing
            If GetControl(t.Control, ctrl) Then
                If TypeOf (ctrl) Is SipFlatTextBox Then
                    Dim txt As SipFlatTextBox = CType(ctrl, SipFlatTextBox)

                    txt.Text = t.Text

                    'change color
                    txt.SelectionStart = 0
                    txt.SelectionLength = txt.TextLength
                    txt.SelectionColor = t.Color
                    txt.SelectionStart = 0
                    txt.SelectionLength = 0
                ElseIf TypeOf (ctrl) Is RichTextBox Then
                    Dim txt As RichTextBox = CType(ctrl, RichTextBox)

                    txt.Text = t.Text

                    'change color
                    txt.SelectionStart = 0
                    txt.SelectionLength = txt.TextLength
                    txt.SelectionColor = t.Color
                    txt.SelectionStart = 0
                    txt.SelectionLength = 0
                Else
                    ' Other controls only get the text, and the color is ignored.
                    ctrl.Text = t.Text
                End If
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    'SetRTF
    'Sets the text of controls with RTFs as Text attribute
    Private Sub SetRTF(ByVal t As TextChangeValue)
        Me.DoInvoke(New IxsaLix.Handlers.OneParameterHandler(AddressOf INVOKE_SetRTF), t)
    End Sub
    'SetRTF
    'Sets the text of controls with RTFs as Text attribute
    Private Sub INVOKE_SetRTF(ByVal t As TextChangeValue)
        Try
            Dim ctrl As Control = Nothing
            If GetControl(t.Control, ctrl) Then
                If TypeOf (ctrl) Is SipFlatTextBox Then
                    'Reset
                    Dim txt As SipFlatTextBox = CType(ctrl, SipFlatTextBox)
                    ' Text, links and markers are cleared first, so nothing from the previous
                    ' document remains.
                    txt.Clear()
                    txt.Links.Clear()
                    txt.AdditionalMarker.Clear()

                    'SetFullText
                    txt.Rtf = t.Text
                    ' While the family section is expanded, every family member that is not yet
                    ' linked is added to the event's own link collection, using its full name.
                    If meFullText.GetExpanded(FullTextType.Family) Then
                        For Each fm As SipPatentMember In meFamily.Values
                            If Not t.Links.ContainsKey(fm.DocId) Then
                                t.Links.Add(New DocIdLink(fm.DocId, fm.FullName, False, False, False))
                            End If
                        Next
                    End If


                    ' Link positions are computed once all links have been added. LsPdf links are
                    ' added only when there is at least one link, while additional markers are
                    ' always added.
                    If t.Links.Count > 0 Then
                        For Each s As SipFlatTextBox.Link In t.Links.Values
                            txt.Links.Add(s)
                        Next
                        txt.SetLinkPositions()

                        'add lspdf links
                        AddLsPdfLinks(txt)
                    End If
                    AddAdditionalMarker(txt)


                    ' Applies meScrollPos again. After UpdateView this is 0, and for a re-render
                    ' it is the captured position.
                    txt.SetScrollOptions(CInt(meScrollPos), False)
                    txt.UpdateScrollBarMarker()

                    'Make sure, that the visibility of the TrackBar is set correctly
                    txt.SetTrackBarVisible()
                ElseIf TypeOf (ctrl) Is RichTextBox Then
                    ' A plain RichTextBox only gets the RTF, without links, markers or scroll
                    ' handling.
                    Dim txt As RichTextBox = CType(ctrl, RichTextBox)
                    txt.Rtf = t.Text
                End If
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

#End Region

End Class
