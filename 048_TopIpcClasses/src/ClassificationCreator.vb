Imports IxsaLix.Controls
Imports IxsaLix.Handlers
Imports IxsaLix.Types.Analyse
Imports LngSelect

''' <summary>
''' What the IPC and the CPC list share: the form made ready for a new list, its columns, the
''' loading display, and the codes and texts of the classes that the server names only by id.
''' BuildColumns and BuildClassList may be called from the worker thread; they run on the form's
''' thread.
''' </summary>
Public MustInherit Class ClassificationCreator

    Public Enum ClassType
        Ipc
        Cpc
    End Enum

    Private _type As ClassType

    Public Property Type() As ClassType
        Get
            Return _type
        End Get
        Set(ByVal value As ClassType)
            _type = value
        End Set
    End Property

    ''' <summary>
    ''' The list is hidden and emptied until the new rows are built, and the form is shown. A member
    ''' list makes the form's level change ask for the same members.
    ''' </summary>
    Protected Sub PrepareForm(ByVal frm As FormTopIpc, ByVal memIds() As Long, ByVal svrTabId As Long, ByVal refresh As Boolean)
        If memIds Is Nothing Then
            frm.SetParams(False, svrTabId)
        Else
            frm.SetParams(True, svrTabId, memIds)
        End If

        frm.lstTopIpc.Visible = False
        frm.lstTopIpc.Rows.Clear()
        frm.lstTopIpc.Columns.Clear()

        If Not frm.Visible Then
            frm.Show(Glob.Own)
        Else
            frm.WindowState = FormWindowState.Normal
            frm.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' The column order is the order of the cells in BuildTopIpc: rank, class, text, count, share.
    ''' </summary>
    Protected Sub BuildColumns(ByVal frm As FormTopIpc)
        If frm.InvokeRequired Then
            frm.Invoke(New OneParameterHandler(AddressOf BuildColumns), New Object() {frm})
            Exit Sub
        End If

        Dim clmRank As New DataGridViewTextBoxColumn
        clmRank.HeaderCell = New SipSortArrowColumnHeaderCell
        clmRank.Width = 50
        clmRank.SortMode = DataGridViewColumnSortMode.Automatic
        clmRank.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmRank.HeaderText = LocalisationDb.GetLng(1021)  '"Rank"
        clmRank.Name = "clmRank"

        Dim clmClass As New DataGridViewTextBoxColumn
        clmClass.HeaderCell = New SipSortArrowColumnHeaderCell
        clmClass.Width = 100
        clmClass.SortMode = DataGridViewColumnSortMode.Automatic
        If Type = ClassType.Ipc Then
            clmClass.HeaderText = "IPC"
        Else
            clmClass.HeaderText = "CPC"
        End If
        clmClass.Name = "clmClass"

        Dim clmText As New DataGridViewTextBoxColumn
        clmText.HeaderCell = New SipSortArrowColumnHeaderCell
        clmText.Width = 300
        clmText.SortMode = DataGridViewColumnSortMode.Automatic
        clmText.HeaderText = LocalisationDb.GetLng(65)
        clmText.Name = "clmClassTxt"

        Dim clmCount As New DataGridViewTextBoxColumn
        clmCount.HeaderCell = New SipSortArrowColumnHeaderCell
        clmCount.Width = 60
        clmCount.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmCount.SortMode = DataGridViewColumnSortMode.Automatic
        clmCount.HeaderText = LocalisationDb.GetLng(1050)  '"Count"
        clmCount.Name = "clmCount"

        Dim clmPrgr As New SipProgressColumn
        clmPrgr.HeaderCell = New SipSortArrowColumnHeaderCell
        clmPrgr.Width = 110
        clmPrgr.SortMode = DataGridViewColumnSortMode.Automatic
        clmPrgr.HeaderText = LocalisationDb.GetLng(2654)  '"Progress"
        clmPrgr.Name = "clmPrgr"

        frm.lstTopIpc.Columns.Add(clmRank)
        frm.lstTopIpc.Columns.Add(clmClass)
        frm.lstTopIpc.Columns.Add(clmText)
        frm.lstTopIpc.Columns.Add(clmCount)
        frm.lstTopIpc.Columns.Add(clmPrgr)
    End Sub

    ''' <summary>
    ''' Shows the loading text above an empty bar in the middle of the list's place.
    ''' </summary>
    Protected Sub BuildLoading(ByVal frm As FormTopIpc)
        Dim area As Control = frm.progressbar.Parent

        frm.progressbar.GrayPercent = 0
        frm.progressbar.GreenPercent = 0
        frm.progressbar.Width = area.Width - 60
        frm.progressbar.Location = New Point(30, (area.Height - frm.progressbar.Height) \ 2)
        frm.progressbar.Visible = True
        frm.progressbar.BringToFront()

        frm.lblLoading.Location = New Point((area.Width - frm.lblLoading.Width) \ 2, frm.progressbar.Top - frm.lblLoading.Height - 10)
        frm.lblLoading.Visible = True
        frm.lblLoading.BringToFront()

        frm.Refresh()
    End Sub

    ''' <summary>
    ''' Gives each class its code and text from the classification data; a class the data does not
    ''' know keeps its id as code and gets no text. The bar fills its first half meanwhile.
    ''' </summary>
    Protected Sub BuildClassList(ByVal lst As List(Of ClassEty), ByVal frm As FormTopIpc)
        If frm.InvokeRequired Then
            frm.Invoke(New TwoParameterHandler(AddressOf BuildClassList), New Object() {lst, frm})
            Exit Sub
        End If

        For i As Integer = 0 To lst.Count - 1
            Dim itm As IPCSelect.IPCItem = Glob.IpcData.GetNode(CInt(lst(i).IpcId))
            If itm Is Nothing Then
                lst(i).IpcName = lst(i).IpcId.ToString
                lst(i).IpcText = ""
            Else
                lst(i).IpcName = itm.GetShortName
                lst(i).IpcText = itm.Text
            End If
            frm.progressbar.GrayPercent = CInt((i + 1) * 50 / lst.Count)
            Application.DoEvents()
        Next
    End Sub

End Class
