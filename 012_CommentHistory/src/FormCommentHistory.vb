' Modal dialog that lists the history of a family comment and shows the full text of the clicked
' entry. Show stores the ids and user and opens the dialog. The Shown handler starts a worker
' thread that fetches the history, numbers the entries from 1 in meCommentList and marshals the
' grid fill onto the UI thread. The grid rows carry those numbers as keys, which the cell click
' uses to find the comment again.
Imports SipServerComm
Imports IxsaLix.Diagnostics
Imports IxsaLix.Threading
Imports IxsaLix.Types
Imports IxsaLix.Handlers

Public Class FormCommentHistory
    ''' <summary>
    ''' The key is the 1-based position of the entry in the returned history, not a server id; each
    ''' grid row carries the same key.
    ''' </summary>
    Private meCommentList As New Dictionary(Of Int64, FamilyComment)
    Private meUser As New User(-1, "<UNDEFINED>")
    Private meMemId As Int64 = 0
    Private meFamId As Int64 = 0

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub FormCommentHistory_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lHIcon As IntPtr = My.Resources.history.GetHicon
        ' Icon.FromHandle does not take ownership of the handle, so a clone is kept and the native
        ' icon from GetHicon is destroyed right after, to avoid leaking it.
        Icon = CType(System.Drawing.Icon.FromHandle(lHIcon).Clone(), System.Drawing.Icon)
        IxsaLix.WindowsAPI.User32.DestroyIcon(lHIcon)
    End Sub

    Public Overloads Sub Show(ByVal memId As Int64, ByVal famId As Int64, _
                              ByVal inUser As User, ByVal parForm As Form)
        meUser = inUser
        meMemId = memId : meFamId = famId
        ShowDialog(parForm)
    End Sub

    ''' <summary>
    ''' The list is loaded once the dialog is shown, so that ShowList finds it visible.
    ''' </summary>
    Private Sub FormCommentHistory_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        InitList(meMemId, meFamId)
    End Sub

    Private Sub InitList(ByVal memId As Int64, ByVal famId As Int64)
        Dim lThread As New Threading.Thread(AddressOf THREAD_InitList)
        lThread.Name = "InitList"
        lThread.Start(New Object() {memId, famId})
    End Sub

    Private Sub THREAD_InitList(ByVal par As Object())
        Try
            Dim lMemId As Int64 = CType(par(0), Int64)
            Dim lFamId As Int64 = CType(par(1), Int64)

            Dim lHistoryList As FamCommentList = _
                ServerDocComment.GetCommentHistory(lMemId, lFamId, meUser.Id)

            Dim lCount As Int64 = 0
            For Each lItem As FamilyComment In lHistoryList
                lCount += 1
                ' Dictionary.Add throws on an existing key, so loading relies on meCommentList
                ' being empty; entries are numbered 1, 2, 3 in the order the server returns them.
                meCommentList.Add(lCount, lItem)
            Next

            ShowList()

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub ShowList()
        ' If the dialog was closed before the fetch ends, no Invoke is attempted and the list
        ' stays unshown.
        If Visible AndAlso IsHandleCreated Then _
            lstCmt.Invoke(New NoParameterHandler(AddressOf INVOKE_ShowList))
    End Sub

    Private Sub INVOKE_ShowList()
        lstCmt.Rows.Clear()
        For Each lItem As KeyValuePair(Of Int64, FamilyComment) In meCommentList
            lstCmt.Rows.Add(lItem.Key, New Object() {lItem.Value.LastModified, _
                                                     lItem.Value.LastModUser.Name, _
                                                     lItem.Value.Comment})
        Next
        ' Sorts by the first column in descending order; ClearSelection leaves no row selected, so
        ' txtCmt changes only on a click.
        lstCmt.Sort(lstCmt.Columns(0), System.ComponentModel.ListSortDirection.Descending)
        lstCmt.ClearSelection()
    End Sub

    Private Sub lstCmt_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles lstCmt.CellClick
        ' RowIndex is -1 for a header click; rows are looked up by key rather than by index
        ' because sorting changes their order.
        If e.RowIndex > -1 Then
            txtCmt.Text = meCommentList.Item(lstCmt.Rows.ItemByIndex(e.RowIndex).Key).Comment
        End If
    End Sub


End Class
