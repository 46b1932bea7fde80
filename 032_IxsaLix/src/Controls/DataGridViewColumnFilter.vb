' Shows a row of text boxes beside a DataGridView, one per column, and filters the grid by their
' text. Init builds the boxes from the grid's columns and names each by its column index, so the
' width handlers and filter loops can find it. Each text change starts a new thread that asks
' mFilterHandler.MayHandle(500) whether to go on, then marshals the filter onto the grid's thread
' with Invoke. The filter either rebuilds the grid from the list given to InitRows, when
' FilterByRows is True, or hides the grid rows that fail to match.
Imports IxsaLix.Forms
Imports IxsaLix.Diagnostics
Imports IxsaLix.Handlers
Imports IxsaLix.Threading

Namespace Controls
Public Class DataGridViewColumnFilter
    Inherits Panel
    ''' <summary>
    ''' Raised only after FilterAddRows has rebuilt the grid without error; hiding rows raises
    ''' nothing.
    ''' </summary>
    Public Event FilterOperationReady()
    Private WithEvents mList As DataGridView = Nothing
    Private mFilterHandler As New MultipleCallHandler(False)
    Private mFilterByRows As Boolean = False
    ''' <summary>
    ''' Every row-mode pass rebuilds the grid from this list, so it must hold all rows, not just the
    ''' shown ones.
    ''' </summary>
    Private mRows As New List(Of SipViewRow)

    Public Sub Init(ByVal lst As DataGridView)
        mList = lst

        ' Copies the boxes first because Clear drops the collection's references, and each old box
        ' still needs disposing.
        Dim myOld(Me.Controls.Count - 1) As Control
        Me.Controls.CopyTo(myOld, 0)
        Me.Controls.Clear()
        For Each old As Control In myOld
            old.Dispose()
        Next

        For Each c As DataGridViewColumn In mList.Columns
            Dim myCtrl As Control = CreateCtrl(c)
            AddHandler myCtrl.TextChanged, AddressOf Ctrl_TextChanged
            Me.Controls.Add(myCtrl)
            ' Moving each new box to index 0 puts the first column's box at the back of the
            ' z-order. Left docking is laid out from the back, so the boxes run left to right in
            ' column order.
            Me.Controls.SetChildIndex(myCtrl, 0)
        Next

    End Sub

    Public Property FilterByRows() As Boolean
        Get
            Return mFilterByRows
        End Get
        Set(ByVal value As Boolean)
            mFilterByRows = value
        End Set
    End Property

    Public Sub InitRows(ByVal inRows As List(Of SipViewRow))
        ' Keeps the caller's list itself, not a copy, so later changes to it show in the next
        ' filter pass.
        mRows = inRows
    End Sub

    Private Function CreateCtrl(ByVal c As DataGridViewColumn) As Control
        Dim myResult As New TextBox
        myResult.Name = c.Index.ToString
        myResult.Width = c.Width
        myResult.Dock = DockStyle.Left

        Return myResult
    End Function

    Private Sub mList_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles mList.ColumnWidthChanged
        If Me.Controls.ContainsKey(e.Column.Index.ToString) Then
            Me.Controls.Item(e.Column.Index.ToString).Width = e.Column.Width
        End If
    End Sub

    Private Sub mList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mList.Resize
        For Each c As DataGridViewColumn In mList.Columns
            If Me.Controls.ContainsKey(c.Index.ToString) Then
                Me.Controls.Item(c.Index.ToString).Width = c.Width
            End If
        Next
    End Sub

    Private Sub Ctrl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Every keystroke starts its own thread; whether that thread goes on to filter rests on
        ' MayHandle.
        Dim myThread As System.Threading.Thread = New System.Threading.Thread(AddressOf Thread_StartFilter)
        myThread.Start()
    End Sub

    Private Sub Thread_StartFilter()
        If mFilterHandler.MayHandle(500) Then
            StartFilter()
        End If
    End Sub

    Private Sub StartFilter()
        ' Invoke runs the filter on the thread that owns the grid, where the grid and text boxes
        ' must be touched, and blocks this worker until it finishes.
        mList.Invoke(New NoParameterHandler(AddressOf INVOKE_StartFilter))
    End Sub

    Private Sub INVOKE_StartFilter()
        If mFilterByRows Then
            FilterAddRows()
        Else
            ' Applies only to hiding rows: 10,000 rows are filtered, while 10,001 show the message
            ' and leave the grid unchanged. Row mode has no such limit.
            If mList.RowCount > 10000 Then
                Dim myMb As New DialogBox()
                myMb.ShowOk("unable to filter more than 10.000 entries", "SIP")
            Else
                FilterSetVisible()
            End If
        End If
    End Sub

    Private Sub FilterAddRows()
        Try
            ' mList must be a SipExtendedView here. Otherwise the cast throws, the catch below
            ' reports it, and no event is raised.
            CType(mList, SipExtendedView).Rows.Clear()

            For Each r As SipViewRow In mRows
                Dim myAdd As Boolean = True
                For Each c As DataGridViewColumn In mList.Columns
                    Dim myCtr As Control = Me.Controls(c.Index.ToString)
                    Dim myShow As Boolean = True
                    ' An empty box matches every row. The test is a case-insensitive substring
                    ' match on the trimmed text. A box holding only spaces trims to "", which
                    ' every value contains. A cell whose Value is Nothing reads as "".
                    If myCtr.Text.Length > 0 Then
                        myShow = Convert.ToString(r.Cells(c.Index).Value).ToLower.Contains(myCtr.Text.Trim.ToLower)
                    End If
                    If myShow = False Then
                        myAdd = False
                        Exit For
                    End If
                Next

                If myAdd = True Then
                    CType(mList, SipExtendedView).Rows.Add(r.Key, r)
                End If
            Next

            RaiseEvent FilterOperationReady()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub FilterSetVisible()
        Try
            ' Uses the same match rule as FilterAddRows, but keeps every row and only sets its
            ' Visible flag.
            For Each r As DataGridViewRow In mList.Rows
                Dim myShow As Boolean = True
                For Each c As DataGridViewColumn In mList.Columns
                    Dim myCtr As Control = Me.Controls(c.Index.ToString)
                    Dim myMatch As Boolean = True
                    If myCtr.Text.Length > 0 Then
                        myMatch = Convert.ToString(r.Cells(c.Index).Value).ToLower.Contains(myCtr.Text.Trim.ToLower)
                    End If
                    If myMatch = False Then
                        myShow = False
                        Exit For
                    End If
                Next

                r.Visible = myShow
            Next
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

End Class
End Namespace
