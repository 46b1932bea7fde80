' Wraps a segment tree control in a form, giving the tree the segment list and assign mode from
' the constructor and re-raising its node-select and drag-drop events as segment events with
' converted segments. Selection mode shows checkboxes and an OK/Cancel panel. OK or Cancel sets
' the IsOK result and hides the form, and showing the form again resets that result. Tree loading
' goes through ShowTree, which marshals onto the form's thread. A "show on start" toggle stores
' the form key in a server option list, guarded by a flag during load.
Imports SipServerComm.ServerDb
Imports LngSelect.LocalisationDb
Imports IxsaLix.Handlers
Imports IxsaLix.Controls
Imports IxsaLix.Forms
Imports IxsaLix.Controls.Constants
Imports IxsaLix.Cls
Imports SipServerComm
Imports Glob = GlobModule.Glob

Public Class FormServerTreeView

#Region "Events"
    Event SegmentSelect(sender As FormServerTreeView, sgt As SipServerSegment, mButton As MouseButtons, ctrlPressed As Boolean)
    Event AfterNodeDragDrop(sender As FormServerTreeView, sgt As SipServerSegment, mIds As Int64())
    Event BeforeNodeDragDrop(sender As FormServerTreeView, sgt As SipServerSegment, mIds As Int64(), isAssign As Boolean, ByRef retSuccess As Boolean)
#End Region

#Region "private members"
    ''' <summary>
    ''' Result of the last dialog; only btnOK sets it True, and Cancel or any VisibleChanged to
    ''' visible sets it back to False.
    ''' </summary>
    Private meIsOk As Boolean = False
    Private meSegmentList As PublicSegmentList = Nothing
    Private meMnuBg As SipControlBackGround = Nothing
    Private meOkCancelBg As SipControlBackGround = Nothing
    Private meIsAssign As Boolean = False
    Private meIsSelection As Boolean = False
    ''' <summary>
    ''' Stays True until Load has finished, so setting btnShowOnStart.Checked from the stored
    ''' options does not write that same value back.
    ''' </summary>
    Private noOnStartChange As Boolean = True
    ''' <summary>
    ''' Key from the constructor; it goes into the registry name and is the id stored in the
    ''' "ShowTreeViewLst" option list.
    ''' </summary>
    Private actKey As Int64 = 0

#End Region

#Region "constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The registry name carries the key, e.g. key 7 gives "FormServerTreeView_Rect_7", so each key
    ''' gets its own name.
    ''' </summary>
    Sub New(inUsrId As Int64, isAssign As Boolean, inSegmentList As PublicSegmentList, inKey As Int64)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.RegistyName = "FormServerTreeView_Rect_" & inKey.ToString
        actKey = inKey
        meIsAssign = isAssign
        meSegmentList = inSegmentList
        ' meIsSelection is still False here, so the checkboxes and OK/Cancel panel stay hidden
        ' until IsSelection is set.
        SetControlOptions()
    End Sub

#End Region

#Region "properties"

    Public Property IsSelection As Boolean
        Set(value As Boolean)
            meIsSelection = value
            SetControlOptions()
        End Set
        Get
            Return meIsSelection
        End Get
    End Property

    Private Sub SetControlOptions()
        Me.treeMain.IsSelection = meIsSelection
        Me.treeMain.CheckBoxes = meIsSelection
        Me.pnlOkCancel.Visible = meIsSelection
        ' With a portable licence in selection mode, the OK button gets text id 2631 and a width
        ' of 155.
        If LicenceInfo.LicenceInfo.IsPortable And meIsSelection Then
            Me.btnOK.LngId = 2631
            Me.btnOK.Width = 155
        End If
        ' Tests bit 1024 of the licence value, e.g. 1025 And 1024 = 1024 gives True; the button
        ' shows only with that bit set and outside selection mode.
        Me.btnShowOnStart.Visible = (Glob.User.License And 1024) = 1024 And Not meIsSelection
        Me.btnHelp.Visible = Not meIsSelection
    End Sub

    Public ReadOnly Property IsOK As Boolean
        Get
            Return meIsOk
        End Get
    End Property

    Public ReadOnly Property IsAssign As Boolean
        Get
            Return meIsAssign
        End Get
    End Property

#End Region

#Region "methods"
    Public Sub SelectSegment(sgtId As Int64)
        ' Ids of zero or below are ignored and leave the current tree selection as it is.
        If sgtId > 0 Then
            treeMain.SelectNode(sgtId)
        End If
    End Sub

    Public Sub DeAssignFamIds(ids() As Int64)
        Me.treeMain.DeAssignFamIds(ids)
    End Sub

    Public Sub AssignMemIds(ids() As Int64)
        Me.treeMain.AssignMemIds(ids)
    End Sub

    Public ReadOnly Property SelectedId As Int64
        Get
            Return treeMain.SelectedId
        End Get
    End Property

    Public Sub UpdateNode(sgtId As Int64)
        Me.treeMain.UpdateNode(sgtId)
    End Sub
#End Region

#Region "events"
    Private Sub FormServerTreeView_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim secOpt As New ServerOptionList(Glob.Options, "ShowTreeViewLst")
        Me.AddKeyCombination(New SipFormKeyInput.KeyCombination(Keys.F5, Keys.None))
        ' The tree is bound to this form before the first ShowTree call below.
        treeMain.InitOwningForm(Me)
        ShowTree(False)
        btnShowOnStart.Checked = secOpt.ContainsOption(actKey)
        btnShowOnStart.Text = GetLng(2423)
        btnRefresh.Text = GetLng(1457)
        meMnuBg = New SipControlBackGround(pnlTop, SipControlBackGround.SipControlGradientSyle.Vertical)
        meOkCancelBg = New SipControlBackGround(pnlOkCancel, SipControlBackGround.SipControlGradientSyle.Vertical)
        noOnStartChange = False
    End Sub

    Private Sub ME_KeyCombinataionPressed(k As SipFormKeyInput.KeyCombination) Handles Me.KeyCombinataionPressed
    End Sub

    Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click
        ShowTree(True)
    End Sub

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        ' The help option key depends on the mode and the upper-cased language, e.g. assign mode
        ' with language "de" reads "G_Lnk_Help_SegmentAssign_DE".
        Dim optKey As String = ""
        If meIsAssign Then
            optKey = "G_Lnk_Help_SegmentAssign_" & LngSelect.LocalisationDb.SelectedLng.ToUpper
        Else
            optKey = "G_Lnk_Help_SegmentSelect_" & LngSelect.LocalisationDb.SelectedLng.ToUpper
        End If
        NavigateURL(Glob.Options.ValStr(optKey))
    End Sub

    Private Sub NavigateURL(inUrl As String)
        Try
            ' Any exception from starting the link is shown in a message box instead of being
            ' passed on.
            Process.Start(inUrl)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub ShowTree(doRefresh As Boolean)
        ' Invoke runs INVOKE_ShowTree synchronously on the thread that owns the form, so ShowTree
        ' can be called from other threads once the handle exists.
        Me.Invoke(New OneParameterHandler(AddressOf INVOKE_ShowTree), doRefresh)
    End Sub

    Public Sub INVOKE_ShowTree(doRefresh As Boolean)
        ' The list and mode are handed to the tree on every call; doRefresh only picks RefreshTree
        ' over ShowTree.
        treeMain.InitSegmentList(meSegmentList, meIsAssign)
        If doRefresh Then
            treeMain.RefreshTree()
        Else
            treeMain.ShowTree()
        End If
    End Sub

    Private Sub treeMain_AfterNodeDragDrop(nde As PublicSegmentNode, mIds() As Long) Handles treeMain.AfterNodeDragDrop
        RaiseEvent AfterNodeDragDrop(Me, nde.ToSipServerSegment, mIds)
    End Sub

    Private Sub treeMain_BeforeNodeDragDrop(nde As PublicSegmentNode, mIds() As Long, isAssign As Boolean, ByRef retSuccess As Boolean) Handles treeMain.BeforeNodeDragDrop
        ' retSuccess is passed ByRef, so a value set by a subscriber flows back to the tree
        ' handler.
        RaiseEvent BeforeNodeDragDrop(Me, nde.ToSipServerSegment, mIds, isAssign, retSuccess)
    End Sub

    Private Sub treeMain_NodeSelect(nde As PublicSegmentNode, mButton As MouseButtons, ctrlPressed As Boolean) Handles treeMain.NodeSelect
        RaiseEvent SegmentSelect(Me, nde.ToSipServerSegment, mButton, ctrlPressed)
    End Sub

    Private Sub btnShowOnStart_CheckedChanged(newCheckState As Boolean) Handles btnShowOnStart.CheckedChanged
        If noOnStartChange Then Exit Sub

        Dim secOpt As New ServerOptionList(Glob.Options, "ShowTreeViewLst")

        If newCheckState = True Then
            Dim addVal As Int32 = 0
            ' Stores 1 for assign mode and 0 otherwise; unchecking removes the key entirely.
            If meIsAssign Then addVal = 1
            secOpt.AddOption(actKey, addVal)
        Else
            secOpt.RemoveOption(actKey)
        End If

    End Sub

    Private Sub FormServerTreeView_VisibleChanged(sender As Object, e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            ' Every time the form is shown, the first top-level node is expanded if the tree has
            ' any.
            If treeMain.Nodes.Count > 0 Then treeMain.Nodes.Item(0).Expand()
            meIsOk = False
        End If
    End Sub

    Public Sub AddTreeCheck(ids() As Long)
        ' Differs from SetTreeCheck only in passing False as the second argument to
        ' SetNodesToCheck.
        Me.treeMain.SetNodesToCheck(ids, False)
    End Sub

    Public Sub SetTreeCheck(ids() As Long)
        Me.treeMain.SetNodesToCheck(ids)
    End Sub

    Public Function GetCheckedSegments() As SipServerTree.PublicSegmentNode()
        Return Me.treeMain.GetCheckedSegments()
    End Function

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        meIsOk = True
        ' Hide rather than Close keeps the form, so the caller can still read IsOK and
        ' GetCheckedSegments afterwards.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        meIsOk = False
        Me.Hide()
    End Sub

#End Region

#Region "Public Methods"
    Public Sub LockSegmentClick(isLock As Boolean)
        Me.treeMain.LockSegmentClick(isLock)
    End Sub
#End Region

End Class
