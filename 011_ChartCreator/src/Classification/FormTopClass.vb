' Lets the user choose a top-N range and, optionally, a level, then reports the choice to its
' owner through events instead of acting on it itself. After construction the owner calls
' SetParams to pick either server-table mode or member-list mode. When cmdChange is clicked, the
' two combo box indices are mapped to numbers and the event for the current mode is raised. The OK
' button only raises OkClicked, and the select-all button toggles the first cell of every row in
' lstClass.
Namespace Classification
Public Class FormTopClass

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = LngSelect.LocalisationDb.GetLng(2804)
    End Sub
    Private Sub FormTopClass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' GetHicon creates an unmanaged icon handle, so the form keeps a managed clone and the
        ' handle is released with DestroyIcon once the temporary icon is disposed.
        Dim hIcon As IntPtr = My.Resources.Resources.diagram4.GetHicon()
        Using tmpIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
            Me.Icon = CType(tmpIcon.Clone(), System.Drawing.Icon)
        End Using
        IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)

        cmbIpcLvl.Items.Add(LngSelect.LocalisationDb.GetLng(2797))
        cmbIpcLvl.Items.Add(LngSelect.LocalisationDb.GetLng(2798))
        cmbIpcLvl.Items.Add(LngSelect.LocalisationDb.GetLng(2799))
        cmbIpcLvl.Items.Add(LngSelect.LocalisationDb.GetLng(2800))
        cmbIpcLvl.Items.Add(LngSelect.LocalisationDb.GetLng(2801))

        cmbTop.Items.Add("Show Top100")
        cmbTop.Items.Add("Show Top500")
        cmbTop.Items.Add("Show Top1000")
        cmbTop.Items.Add("Show Top5000")
        cmbTop.Items.Add("Show All")

        ' Both combo boxes start at their first entry, so clicking cmdChange with no user choice
        ' yields range 100, and level 1 if the level box is enabled.
        cmbTop.SelectedIndex = 0
        cmbIpcLvl.SelectedIndex = 0

        ' The level box stays disabled until chkUseLvl is checked, and cmdChange treats a disabled
        ' box as level 0.
        cmbIpcLvl.Enabled = False

        cmdChange.Enabled = True

    End Sub
    ''' <summary>
    ''' Call this before cmdChange is clicked. In member-list mode svrTabId is not stored, so the
    ''' event carries whatever _mServerTabId already held, which is 0 on a fresh form.
    ''' </summary>
    Public Sub SetParams(ByVal title As String, ByVal isMemLst As Boolean, Optional ByVal svrTabId As Long = 0, Optional ByVal memLst As Long() = Nothing)

        Me.Text = title
        If isMemLst = True Then
            _mIsMemAnl = True
            _mMemLst = memLst
        ElseIf isMemLst = False Then
            _mIsMemAnl = False
            _mServerTabId = svrTabId
        End If

    End Sub

    Private _mServerTabId As Long
    Private _mMemLst As Long()
    Private _mIsMemAnl As Boolean

    Public Event OkClicked()
    Public Event IpcLvlChanged(ByVal lvl As Short, ByVal svrTabId As Long, ByVal range As Long)
    Public Event IpcLvlChangedMemLst(ByVal lvl As Short, ByVal memLst As Long(), ByVal svrTabId As Long, ByVal range As Long)

    Private Sub chkUseLvl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseLvl.CheckedChanged
        If chkUseLvl.Checked = True Then
            cmbIpcLvl.Enabled = True
        ElseIf chkUseLvl.Checked = False Then
            cmbIpcLvl.Enabled = False
        End If
    End Sub

    Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
        Dim lvl As Short
        Dim range As Long = 0

        ' The index maps to a row count, for example index 2 gives range 1000, and "Show All" at
        ' index 4 is passed as -1.
        If cmbTop.SelectedIndex = 0 Then
            range = 100
        ElseIf cmbTop.SelectedIndex = 1 Then
            range = 500
        ElseIf cmbTop.SelectedIndex = 2 Then
            range = 1000
        ElseIf cmbTop.SelectedIndex = 3 Then
            range = 5000
        ElseIf cmbTop.SelectedIndex = 4 Then
            range = -1
        End If

        If cmbIpcLvl.Enabled = True Then
            ' The level is the index plus one, so the third entry gives level 3.
            If cmbIpcLvl.SelectedIndex = 0 Then
                lvl = 1
            ElseIf cmbIpcLvl.SelectedIndex = 1 Then
                lvl = 2
            ElseIf cmbIpcLvl.SelectedIndex = 2 Then
                lvl = 3
            ElseIf cmbIpcLvl.SelectedIndex = 3 Then
                lvl = 4
            ElseIf cmbIpcLvl.SelectedIndex = 4 Then
                lvl = 5
            ElseIf cmbIpcLvl.SelectedIndex = 5 Then
                lvl = 6
            End If
        Else
            lvl = 0
        End If

        ' Each click raises only one of the two events, chosen by the mode set in SetParams.
        If _mIsMemAnl = False Then
            RaiseEvent IpcLvlChanged(lvl, _mServerTabId, range)
        Else
            RaiseEvent IpcLvlChangedMemLst(lvl, _mMemLst, _mServerTabId, range)
        End If


    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        RaiseEvent OkClicked()

    End Sub

    ''' <summary>
    ''' This flag tracks the last toggle rather than the actual cell states, so after rows are
    ''' checked by hand the next click may clear them instead of selecting them.
    ''' </summary>
    Private _mIsSelAll As Boolean = False
    Private Sub btnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelAll.Click
        If _mIsSelAll = False Then
            For Each item As IxsaLix.Controls.SipViewRow In lstClass.Rows
                item.Cells(0).Value = True
            Next
            _mIsSelAll = True
        Else
            For Each item As IxsaLix.Controls.SipViewRow In lstClass.Rows
                item.Cells(0).Value = False
            Next
            _mIsSelAll = False
        End If
    End Sub

End Class
End Namespace
