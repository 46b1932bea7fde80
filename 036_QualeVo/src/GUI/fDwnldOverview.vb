' Drives a download overview window: a list of patent rows (lvPatents) whose loads the user can
' pause, continue, cancel, reload, boost or remove. Each such request is sent out as an event
' through a GuiEventManager rather than acted on here. Auto-sort and three auto-remove choices are
' read from stored options at construction, kept as checked menu items, pushed to the event
' manager whenever it is assigned or a choice is toggled, and written back when the form closes. A
' right click on a row captures the rows and their tags and builds a context menu whose entries
' depend on the rows' load states. The captured tags are sent with the chosen entry, then cleared
' when the menu closes.
Imports QualeVo.Common

Namespace GUI
Partial Friend Class fDwnldOverview
    ''' <summary>
    ''' Provides all "things" autoremove-ish
    ''' </summary>
    Private Enum tAutoRemoveOption
        ''' <summary>
        ''' Each value is a distinct bit, so the three choices can be ORed into one stored number
        ''' under "ID_AutoRemove" and tested back with And.
        ''' </summary>
        AR_SUCCESSFULL = 1
        AR_CANCELED = 2
        AR_FAILED = 4
    End Enum

    ''' <summary>
    ''' Set from outside through guiEvents, and stays Nothing until then unless the getter creates a
    ''' fallback instance.
    ''' </summary>
    Private m_oEvents As GuiEventManager
    ''' <summary>
    ''' Rows captured by the last right click on a row; Nothing while no context menu is pending.
    ''' </summary>
    Private m_oContextMenuLIs As List(Of ListViewItem)
    ''' <summary>
    ''' Tag strings of those rows, in the same order, handed to every context menu request.
    ''' </summary>
    Private m_oContextMenuItemTags As List(Of String)

    ''' <summary>
    ''' Names given to the context menu entries built at run time; cmList_ItemClicked dispatches on
    ''' these names, so each must be unique and match in both methods.
    ''' </summary>
    Private Const CMITEM_BOOST As String = "cmItemBoost"
    Private Const CMITEM_PAUSE As String = "cmItemPause"
    Private Const CMITEM_CONTINUE As String = "cmItemContinue"
    Private Const CMITEM_CANCEL As String = "cmItemCancel"
    Private Const CMITEM_REMOVE As String = "cmItemRemove"
    Private Const CMITEM_RELOAD As String = "cmItemReload"

    Public Sub New()
        Application.EnableVisualStyles()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitializeMyComponent()
    End Sub

    ''' <summary>
    ''' Setting the manager at once re-sends the current auto-remove choices, because those raised
    ''' during construction were skipped while no manager existed. Reading never returns Nothing: a
    ''' new manager is created on first read if none was set.
    ''' </summary>
    Public Property guiEvents() As GuiEventManager
        Set(ByVal value As GuiEventManager)
            m_oEvents = value
            RaiseCurrentAutoRemoves()
        End Set
        Get
            If m_oEvents Is Nothing Then
                m_oEvents = New GuiEventManager
            End If
            Return m_oEvents
        End Get
    End Property

    ''' <summary>
    ''' Language texts and options are loaded after InitializeComponent because both write to the
    ''' designer controls.
    ''' </summary>
    Private Sub InitializeMyComponent()
        Control.CheckForIllegalCrossThreadCalls = False
        loadLanguage()
        loadOptions()
    End Sub

    Private Sub loadLanguage()
        Me.lblPgs.Text = Common.Language.getTxt(2056) & " 0"
        Me.lblDcs.Text = Common.Language.getTxt(2057) & " 0/0"
        Me.menView.Text = Common.Language.getTxt(2058)
        Me.menAutoRemSuccess.Text = Common.Language.getTxt(2059)
        Me.menAutoRemCanceled.Text = Common.Language.getTxt(2060)
        Me.menAutoRemFailed.Text = Common.Language.getTxt(2061)
        Me.menAutoSort.Text = Common.Language.getTxt(2062)
        Me.menControl.Text = Common.Language.getTxt(2063)
        Me.menPause.Text = Common.Language.getTxt(2064)
        Me.menContinue.Text = Common.Language.getTxt(2065)
        Me.menStop.Text = Common.Language.getTxt(2066)
        Me.menOptions.Text = Common.Language.getTxt(2067)
        Me.ToolStripMenuItem1.Text = Common.Language.getTxt(2068)
        Me.ToolStripMenuItem2.Text = Common.Language.getTxt(2069)
        Me.ToolStripMenuItem3.Text = Common.Language.getTxt(2070)
        Me.menRetry.Text = Common.Language.getTxt(2071)
        Me.menRetryFailed.Text = Common.Language.getTxt(2072)
        Me.menRetryFailedSelected.Text = Common.Language.getTxt(2073)
        Me.menCopy.Text = Common.Language.getTxt(2074)
        Me.menCopyAll.Text = Common.Language.getTxt(2075)
        Me.menCopySelected.Text = Common.Language.getTxt(2076)
        Me.menCopyFailed.Text = Common.Language.getTxt(2077)
        Me.ToolStripButtonExit.Text = Common.Language.getTxt(2078)
        Me.Text = Common.Language.getTxt(2079)
    End Sub

    Private Sub loadOptions()
        Dim lValue As Long
        Dim sKey As String = "ID_AutoSort"
        ' Any stored value above zero turns auto-sort on; with nothing stored, the default of 1
        ' turns it on.
        If DataBase.Common.INavOptions.GetOptValNum(sKey, 1) > 0 Then
            menAutoSort.Checked = True
        Else
            menAutoSort.Checked = False
        End If
        lvPatents.autoSort = menAutoSort.Checked

        sKey = "ID_AutoRemove"

        ' Default is AR_SUCCESSFULL Or AR_FAILED = 1 Or 4 = 5, so with nothing stored, success and
        ' failed are checked and canceled is not; a stored 2 would check only canceled.
        lValue = CLng(DataBase.Common.INavOptions.GetOptValNum(sKey, tAutoRemoveOption.AR_SUCCESSFULL Or tAutoRemoveOption.AR_FAILED))
        If (lValue And tAutoRemoveOption.AR_SUCCESSFULL) = tAutoRemoveOption.AR_SUCCESSFULL Then
            menAutoRemSuccess.Checked = True
        Else
            menAutoRemSuccess.Checked = False
        End If

        If (lValue And tAutoRemoveOption.AR_CANCELED) = tAutoRemoveOption.AR_CANCELED Then
            menAutoRemCanceled.Checked = True
        Else
            menAutoRemCanceled.Checked = False
        End If

        If (lValue And tAutoRemoveOption.AR_FAILED) = tAutoRemoveOption.AR_FAILED Then
            menAutoRemFailed.Checked = True
        Else
            menAutoRemFailed.Checked = False
        End If
        ' Takes effect only if a manager is already assigned; otherwise the guiEvents setter sends
        ' these choices later.
        RaiseCurrentAutoRemoves()
    End Sub

    ''' <summary>
    ''' Inverse of loadOptions: the flags are summed, which equals ORing them because each is a
    ''' distinct bit, e.g. success and canceled checked gives 1 + 2 = 3.
    ''' </summary>
    Private Sub saveOptions()
        Dim lValue As Long = 0
        DataBase.Common.INavOptions.SetOptValNum("ID_AutoSort", CInt(IIf(menAutoSort.Checked, 1, 0)))
        If menAutoRemSuccess.Checked Then lValue += CLng(tAutoRemoveOption.AR_SUCCESSFULL)
        If menAutoRemCanceled.Checked Then lValue += CLng(tAutoRemoveOption.AR_CANCELED)
        If menAutoRemFailed.Checked Then lValue += CLng(tAutoRemoveOption.AR_FAILED)
        DataBase.Common.INavOptions.SetOptValNum("ID_AutoRemove", CInt(lValue))
    End Sub

    Private Sub btnCopy_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        menCopyAll_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Each row yields its first two cells joined with all spaces removed, e.g. cells "EP" and "1
    ''' 234 567" become "EP1234567". Every number is prefixed with vbCrLf, so Mid(..., 3) drops the
    ''' first two characters to leave one number per line with no leading break. With no rows,
    ''' nothing is put on the clipboard, though it was still cleared.
    ''' </summary>
    Private Sub menCopyAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menCopyAll.Click
        Dim sDocNumber As String
        Dim sDocNumbers As String = ""
        Dim oLI As ListViewItem
        Try
            Clipboard.Clear()
            For Each oLI In lvPatents.Items
                sDocNumber = oLI.SubItems(0).Text & " " & oLI.SubItems(1).Text
                sDocNumber = sDocNumber.Replace(" ", "")
                sDocNumbers &= vbCrLf & sDocNumber
            Next
            If sDocNumbers.Length > 0 Then
                Clipboard.SetText(Mid(sDocNumbers, 3))
            End If
        Catch ex As Exception
            ' Clipboard errors are shown through the debug message box instead of propagating out
            ' of the click handler.
            Common.MessageBox.DEBUG_MBox("CopyAll(Clipboard) failed: " & ex.Message, "", "", 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Same as menCopyAll_Click but limited to the selected rows.
    ''' </summary>
    Private Sub menCopySelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menCopySelected.Click
        Dim sDocNumber As String
        Dim sDocNumbers As String = ""
        Dim oLI As ListViewItem
        Try
            Clipboard.Clear()
            For Each oLI In lvPatents.SelectedItems
                sDocNumber = oLI.SubItems(0).Text & " " & oLI.SubItems(1).Text
                sDocNumber = sDocNumber.Replace(" ", "")
                sDocNumbers &= vbCrLf & sDocNumber
            Next
            If sDocNumbers.Length > 0 Then
                Clipboard.SetText(Mid(sDocNumbers, 3))
            End If
        Catch ex As Exception
            Common.MessageBox.DEBUG_MBox("CopySelected(Clipboard) failed: " & ex.Message, "", "", 0, 0)
        End Try
    End Sub

    Private Sub menCopyFailed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menCopyFailed.Click
        Dim sDocNumber As String
        Dim sDocNumbers As String = ""
        Dim oLI As ListViewItem
        Try
            Dim sStat As String
            Clipboard.Clear()
            For Each oLI In lvPatents.Items
                sStat = lvPatents.getCellData(oLI, DwnldListView.COL_PROGRESS)
                ' Only rows whose progress cell text equals one of two language texts are copied,
                ' so the match depends on those texts being the ones the list writes into that
                ' cell.
                If sStat = Language.getTxt(2080) Or sStat = Language.getTxt(2081) Then
                    sDocNumber = oLI.SubItems(0).Text & " " & oLI.SubItems(1).Text
                    sDocNumber = sDocNumber.Replace(" ", "")
                    sDocNumbers &= vbCrLf & sDocNumber
                End If
            Next
            If sDocNumbers.Length > 0 Then
                Clipboard.SetText(Mid(sDocNumbers, 3))
            End If
        Catch ex As Exception
            Common.MessageBox.DEBUG_MBox("CopyFailed(Clipboard) failed: " & ex.Message, "", "", 0, 0)
        End Try
    End Sub

    Private Sub cmdReload_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        menCopySelected_Click(sender, e)
    End Sub

    Private Sub menPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menPause.Click
        ' Pause and stop both go out as an end-load request for all loads, differing only in the
        ' state requested.
        guiEvents.RaiseRequestAllEndLoad(IsDefs.eLdStat.DONE_PAUSED)
    End Sub

    Private Sub menContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menContinue.Click
        guiEvents.RaiseRequestAllContinue()
    End Sub

    Private Sub ToolStripButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonExit.Click
        Dim bDiscardExit As Boolean
        guiEvents.RaiseRequestExit(bDiscardExit)
    End Sub

    Private Sub menStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menStop.Click
        guiEvents.RaiseRequestAllEndLoad(IsDefs.eLdStat.DONE_CANCELED)
    End Sub

    Private Sub fDwnldOverview_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs only when closing was not canceled, so options are saved on an actual close.
        saveOptions()
    End Sub

    Private Sub fDwnldOverview_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim bDiscardExit As Boolean
        ' bDiscardExit starts False, so the window closes unless the exit request sets it.
        guiEvents.RaiseRequestExit(bDiscardExit)
        ' A True left in bDiscardExit by the exit request keeps the window open.
        e.Cancel = bDiscardExit
    End Sub

    Private Sub menRetryFailed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menRetryFailed.Click
        ' False here and True in menRetryFailedSelected_Click; the receiver of the event decides
        ' what the flag selects.
        guiEvents.RaiseRequestAllReload(False)
    End Sub

    Private Sub menRetryFailedSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menRetryFailedSelected.Click
        guiEvents.RaiseRequestAllReload(True)
    End Sub

    Private Sub menAutoSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menAutoSort.Click
        ' The check mark is toggled here and copied to the list; it is persisted only when the
        ' form closes.
        menAutoSort.Checked = Not menAutoSort.Checked
        lvPatents.autoSort = menAutoSort.Checked
    End Sub

    Private Sub lvPatents_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvPatents.KeyDown
        Select Case e.KeyCode
            ' Delete cancels the selected loads (DONE_CANCELED) rather than removing them,
            ' identifying them by their Tag strings. Nothing is raised when no row is selected.
            Case Keys.Delete
                Dim oList As New List(Of String)
                Dim oLI As ListViewItem
                For Each oLI In lvPatents.SelectedItems
                    oList.Add(CStr(oLI.Tag))
                Next
                If oList.Count > 0 Then
                    guiEvents.RaiseRequestEndLoad(oList, IsDefs.eLdStat.DONE_CANCELED)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sends the full auto-remove state: DONE_REMOVE is always on, and the other three follow the
    ''' menu check marks.
    ''' </summary>
    Private Sub RaiseCurrentAutoRemoves()
        If m_oEvents Is Nothing Then Exit Sub
        m_oEvents.RaiseAutoRemoveStat(IsDefs.eLdStat.DONE_REMOVE, True)
        m_oEvents.RaiseAutoRemoveStat(IsDefs.eLdStat.DONE_SUCCESS, menAutoRemSuccess.Checked)
        m_oEvents.RaiseAutoRemoveStat(IsDefs.eLdStat.DONE_CANCELED, menAutoRemCanceled.Checked)
        m_oEvents.RaiseAutoRemoveStat(IsDefs.eLdStat.DONE_FAILED, menAutoRemFailed.Checked)
    End Sub

    Private Sub menAutoRemSuccess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menAutoRemSuccess.Click
        ' Each toggle sends just the changed state; the stored option is written only on close.
        menAutoRemSuccess.Checked = Not menAutoRemSuccess.Checked
        m_oEvents.RaiseAutoRemoveStat(IsDefs.eLdStat.DONE_SUCCESS, menAutoRemSuccess.Checked)
    End Sub

    Private Sub menAutoRemCanceled_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menAutoRemCanceled.Click
        menAutoRemCanceled.Checked = Not menAutoRemCanceled.Checked
        m_oEvents.RaiseAutoRemoveStat(IsDefs.eLdStat.DONE_CANCELED, menAutoRemCanceled.Checked)
    End Sub

    Private Sub menAutoRemFailed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menAutoRemFailed.Click
        menAutoRemFailed.Checked = Not menAutoRemFailed.Checked
        m_oEvents.RaiseAutoRemoveStat(IsDefs.eLdStat.DONE_FAILED, menAutoRemFailed.Checked)
    End Sub

    Private Sub lvPatents_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPatents.MouseUp
        ' Right-clicking a selected row targets the whole selection, while right-clicking an
        ' unselected row targets just that row and leaves the selection as it is. A click on empty
        ' space leaves the captured lists unchanged.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim oLI As ListViewItem = lvPatents.HitTest(e.Location).Item
            If oLI IsNot Nothing Then
                m_oContextMenuLIs = New List(Of ListViewItem)
                If oLI.Selected Then
                    For Each oLI In lvPatents.SelectedItems
                        m_oContextMenuLIs.Add(oLI)
                    Next
                Else
                    m_oContextMenuLIs.Add(oLI)
                End If
                buildContextMenu()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts the captured rows by the state type of their progress cell tag. Anything not failed,
    ''' paused, canceled or succeeded counts as active.
    ''' </summary>
    Private Sub buildContextMenu()
        Dim iFailed As Int32, iPaused As Int32, iCanceled As Int32, iOK As Int32, iActive As Int32
        Dim oList As New List(Of String)
        Dim oLI As ListViewItem
        iPaused = 0 : iFailed = 0 : iCanceled = 0 : iOK = 0 : iActive = 0
        For Each oLI In m_oContextMenuLIs
            oList.Add(CStr(oLI.Tag))
            ' catstate
            Select Case lvPatents.getTypForTag( _
                            lvPatents.getCellTag(oLI, "PROGRESS"))
                Case IsDefs.eLdStat.DONE_FAILED : iFailed += 1
                Case IsDefs.eLdStat.DONE_PAUSED : iPaused += 1
                Case IsDefs.eLdStat.DONE_CANCELED : iCanceled += 1
                Case IsDefs.eLdStat.DONE_SUCCESS : iOK += 1
                Case Else : iActive += 1
            End Select
        Next
        m_oContextMenuItemTags = oList
        ' Entries are rebuilt on each right click. Example: one failed row and one active row give
        ' Boost, Pause, Cancel, Remove and Retry, but no Continue because nothing is paused.
        cmList.Items.Clear()
        If iActive > 0 Then
            cmList.Items.Add(Common.Language.getTxt(2082)).Name = CMITEM_BOOST
        End If
        If iActive > 0 Then
            ' The pause, continue, cancel and retry entries reuse the text numbers of the matching
            ' main menu items.
            cmList.Items.Add(Common.Language.getTxt(2064)).Name = CMITEM_PAUSE
        End If
        If iPaused > 0 Then
            cmList.Items.Add(Common.Language.getTxt(2065)).Name = CMITEM_CONTINUE
        End If
        If iActive > 0 Then
            cmList.Items.Add(Common.Language.getTxt(2066)).Name = CMITEM_CANCEL
        End If
        ' Remove is offered for any non-empty capture, whatever the states.
        If m_oContextMenuItemTags.Count > 0 Then
            cmList.Items.Add(Common.Language.getTxt(2083)).Name = CMITEM_REMOVE
        End If
        If iFailed + iCanceled > 0 Then
            cmList.Items.Add(Common.Language.getTxt(2071)).Name = CMITEM_RELOAD
        End If
    End Sub

    Private Sub cmList_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
                    Handles cmList.ItemClicked
        ' Dispatches on the entry Name set in buildContextMenu and sends the tags captured at
        ' right click, not the current selection.
        Dim sItemName As String = e.ClickedItem.Name
        Select Case sItemName
            Case CMITEM_BOOST : guiEvents.RaiseRequestBoost(m_oContextMenuItemTags)
            Case CMITEM_PAUSE : guiEvents.RaiseRequestEndLoad(m_oContextMenuItemTags, IsDefs.eLdStat.DONE_PAUSED)
            Case CMITEM_CONTINUE : guiEvents.RaiseRequestContinue(m_oContextMenuItemTags)
            Case CMITEM_CANCEL : guiEvents.RaiseRequestEndLoad(m_oContextMenuItemTags, IsDefs.eLdStat.DONE_CANCELED)
            Case CMITEM_REMOVE : guiEvents.RaiseRequestEndLoad(m_oContextMenuItemTags, IsDefs.eLdStat.DONE_REMOVE)
            Case CMITEM_RELOAD : guiEvents.RaiseRequestReload(m_oContextMenuItemTags)
        End Select
    End Sub

    Private Sub cmList_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmList.Opening
        ' Cancels opening unless a right click on a row has captured targets. Closed resets both
        ' to Nothing, so the menu opens only after such a capture.
        If m_oContextMenuItemTags Is Nothing Or m_oContextMenuLIs Is Nothing Then
            e.Cancel = True
        End If
    End Sub

    Private Sub cmList_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmList.Opened
    End Sub

    Private Sub cmList_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles cmList.Closed
        ' Clears the captured targets so the next opening needs a fresh right click on a row.
        m_oContextMenuItemTags = Nothing
        m_oContextMenuLIs = Nothing
    End Sub
End Class
End Namespace
