' Keeps a key-to-row index over the rows of a SipExtendedView, whose row list itself lives in the
' parent's RowsOrg. Add, Insert, Remove and Clear do not touch RowsOrg here. They raise RowAdd,
' RowInsert, RowRemove or RowsClear for listeners, then update the Dictionary and attach or detach
' each row's KeyChanged handler. Row_KeyChanged moves index entries when a row's Key changes.
' Count, ItemByIndex and SipRowEnumerator read RowsOrg by position, while Item and ContainsKey
' read only the index, so the two can differ for unindexed or duplicate-key rows.
Imports System.Collections.Generic
Imports System.Windows.Forms

Namespace Controls
    Public Class SipRowCollection


        Public Delegate Sub RowAddEventHandler(row As SipViewRow)
        Public Delegate Sub RowInsertEventHandler(pos As Long, row As SipViewRow)
        Public Delegate Sub RowRemoveEventHandler(row As SipViewRow)
        Public Delegate Sub RowsClearEventHandler()
        Public Event RowAdd As RowAddEventHandler
        Public Event RowInsert As RowInsertEventHandler
        Public Event RowRemove As RowRemoveEventHandler
        Public Event RowsClear As RowsClearEventHandler

        Private meParControl As SipExtendedView
        Private meSubTextCtrlType As Type
        Private meSubTextMultiline As Boolean = False

        ''' <summary>
        ''' Holds at most one row per key, the first one added under it; inserted rows that are not
        ''' SipViewRow never enter it.
        ''' </summary>
        Private meKeyIndexCol As New Dictionary(Of Long, SipViewRow)

        ''' <summary>
        ''' RichTextBox stays the subtext control type until SetSubTextControlType is called, and
        ''' the type reaches only rows built by CreateNewSipRow.
        ''' </summary>
        Public Sub New(ByVal iParControl As SipExtendedView)
            meParControl = iParControl
            meSubTextCtrlType = GetType(RichTextBox)
        End Sub


        Public Sub SetSubTextControlType(ByVal inType As Type)
            meSubTextCtrlType = inType
        End Sub

        ''' <summary>
        ''' Counted from RowsOrg, not from the key index, so rows sharing a key or never indexed are
        ''' still included.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return meParControl.RowsOrg.Count
            End Get
        End Property

        Public Function ContainsKey(rowKey As Long) As Boolean
            Return meKeyIndexCol.ContainsKey(rowKey)
        End Function

        ''' <summary>
        ''' An unknown key yields Nothing instead of throwing.
        ''' </summary>
        Default Public ReadOnly Property Item(rowKey As Long) As SipViewRow
            Get
                Dim ret As SipViewRow = Nothing
                If meKeyIndexCol.ContainsKey(rowKey) Then
                    ret = meKeyIndexCol(rowKey)
                End If
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' A negative index returns Nothing without a report; an index past the end throws inside,
        ''' is reported and also returns Nothing. SipRowEnumerator relies on the Nothing at -1 to
        ''' stop.
        ''' </summary>
        Public ReadOnly Property ItemByIndex(rowIndex As Long) As SipViewRow
            Get
                Try
                    If rowIndex >= 0 Then
                        Return CType(meParControl.RowsOrg(CInt(rowIndex)), SipViewRow)
                    Else
                        Return Nothing
                    End If

                Catch ex As Exception
                    Diagnostics.ErrorReporting.ReportError(ex)
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Read only when CreateNewSipRow builds a row, so changing it later leaves existing rows
        ''' as they are.
        ''' </summary>
        Public Property SubTextMultiline As Boolean
            Get
                Return meSubTextMultiline
            End Get
            Set(value As Boolean)
                meSubTextMultiline = value
            End Set
        End Property


        ''' <summary>
        ''' The row must be an Object array, because CreateNewSipRow casts it to Object(). The key
        ''' becomes both the row's Key and its index key.
        ''' </summary>
        Public Sub Add(ByVal key As Long, ByVal row As Object)
            AddRow(key, CreateNewSipRow(key, "", row))
        End Sub

        Public Sub Add(ByVal key As Long, ByVal row As Object(), ByVal subText As String)
            AddRow(key, CreateNewSipRow(key, subText, row))
        End Sub
        ''' <summary>
        ''' RowInsert is raised first, with the position. Only SipViewRow rows are indexed and
        ''' tracked, and a key already indexed keeps its earlier row.
        ''' </summary>
        Public Sub Insert(ByVal pos As Long, ByVal row As Windows.Forms.DataGridViewRow)

            RaiseEvent RowInsert(pos, row)

            If TypeOf row Is SipViewRow Then
                If meKeyIndexCol.ContainsKey(CType(row, SipViewRow).Key) = False Then
                    meKeyIndexCol.Add(CType(row, SipViewRow).Key, CType(row, SipViewRow))
                End If
                AddHandler CType(row, SipViewRow).KeyChanged, AddressOf Row_KeyChanged

            End If

        End Sub
        Public Sub Add(ByVal key As Long, ByVal row As Windows.Forms.DataGridViewRow)

            AddRow(key, row)
        End Sub

        Public Sub Add(ByVal key As Long, ByVal row As Windows.Forms.DataGridViewRow, ByVal subText As String)
            AddRow(key, row)
        End Sub


        ''' <summary>
        ''' Handlers are detached while RowsOrg still lists the rows, before RowsClear listeners
        ''' run. The For Each cast needs every entry of RowsOrg to be a SipViewRow.
        ''' </summary>
        Public Sub Clear()
            For Each r As SipViewRow In meParControl.RowsOrg
                RemoveHandler r.KeyChanged, AddressOf Row_KeyChanged
            Next

            RaiseEvent RowsClear()
            meKeyIndexCol.Clear()
        End Sub


        Public Sub Remove(ByVal key As Long)
            RemoveRow(key)
        End Sub

        Public Sub Remove(ByVal row As SipViewRow)
            RemoveRow(row.Key)
        End Sub
        ''' <summary>
        ''' The parent's RowTemplate must be a SipViewRow. Init sets Key before AddRow subscribes to
        ''' KeyChanged, so that first key never reaches Row_KeyChanged; AddRow indexes the row under
        ''' the key argument instead.
        ''' </summary>
        Private Function CreateNewSipRow(ByVal key As Long, ByVal subText As String, ByVal row As Object) As SipViewRow
            Dim r As SipViewRow = CType(meParControl.RowTemplate.Clone(), SipViewRow)
            r.SetSubTextControlType(meSubTextCtrlType)
            r.Init(meParControl, key, subText, CType(row, Object()))

            r.SubTextMultiline = meSubTextMultiline
            Return r
        End Function

        ''' <summary>
        ''' An unknown key does nothing and raises no event. RowRemove fires while the key is still
        ''' indexed, so listeners can still look the row up through Item.
        ''' </summary>
        Protected Overridable Sub RemoveRow(ByVal key As Long)
            If ContainsKey(key) = True Then
                RemoveHandler Me.Item(key).KeyChanged, AddressOf Row_KeyChanged
                RaiseEvent RowRemove(Me.Item(key))

                If meKeyIndexCol.ContainsKey(key) Then
                    meKeyIndexCol.Remove(key)
                End If
            End If

        End Sub

        ''' <summary>
        ''' RowAdd fires before the row is indexed. On a duplicate key the event still fires and the
        ''' handler is attached, but the index keeps the earlier row.
        ''' </summary>
        Protected Overridable Sub AddRow(ByVal key As Long, ByVal row As SipViewRow)

            RaiseEvent RowAdd(row)
            If meKeyIndexCol.ContainsKey(key) = False Then
                meKeyIndexCol.Add(key, row)
            End If
            AddHandler row.KeyChanged, AddressOf Row_KeyChanged

        End Sub

        ''' <summary>
        ''' rowIndex is the row's own Index. It is -1 before the row is in a grid, which makes
        ''' changedRow Nothing, so the entry is simply moved. Example: an indexed row changes from
        ''' key 5 to 9, its entry is re-added under 9 and 5 is removed. If oldKey was never indexed,
        ''' nothing happens and the row stays unindexed.
        ''' </summary>
        Private Sub Row_KeyChanged(ByVal oldKey As Long, newKey As Long, ByVal rowIndex As Long)
            Dim changedRow As SipViewRow = ItemByIndex(rowIndex)
            If meKeyIndexCol.ContainsKey(oldKey) Then

                ' An entry held by another row with the same key stays where it is. The changed
                ' row is indexed under its new key if that key is free.
                If changedRow IsNot Nothing AndAlso meKeyIndexCol(oldKey) IsNot changedRow Then
                    If meKeyIndexCol.ContainsKey(newKey) = False Then
                        meKeyIndexCol.Add(newKey, changedRow)
                    End If
                    Exit Sub
                End If

                meKeyIndexCol.Add(newKey, meKeyIndexCol(oldKey))
                meKeyIndexCol.Remove(oldKey)

            End If
        End Sub

        ''' <summary>
        ''' Maps a subtext control or panel back to its row, since SipViewRow names both after the
        ''' row key. Example: Name "42" returns Item(42). A non-numeric name or an unknown key gives
        ''' Nothing.
        ''' </summary>
        Public Function GetParentRow(ByVal inCtrl As Windows.Forms.Control) As SipViewRow
            Dim keyAsStr As String = inCtrl.Name
            Dim key As Long = -1
            If IsNumeric(keyAsStr) Then
                key = Convert.ToInt64(keyAsStr)
                If ContainsKey(key) Then
                    Return Item(key)
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' A public GetEnumerator lets For Each loop over the collection even though the class does
        ''' not implement IEnumerable.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator

            Return New SipRowEnumerator(Me)

        End Function
    End Class

    ''' <summary>
    ''' Walks the rows from last to first by position.
    ''' </summary>
    Public Class SipRowEnumerator
        Implements System.Collections.IEnumerator

        Private rowList As SipRowCollection
        Private currentRow As SipViewRow
        Private currentIndex As Integer

        Public Sub New(ByVal inRowList As SipRowCollection)
            rowList = inRowList
            Reset()
        End Sub
        ''' <summary>
        ''' Example with Count 3: indexes 2, 1 and 0 yield rows, then -1 gives Nothing and False. An
        ''' empty collection returns False on the first call. Any Nothing from ItemByIndex ends the
        ''' walk early.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext

            Dim ret As Boolean = True
            currentIndex -= 1
            currentRow = rowList.ItemByIndex(currentIndex)

            If currentRow Is Nothing Then
                ret = False
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Starts one past the last index, so the first MoveNext lands on Count - 1.
        ''' </summary>
        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            currentIndex = rowList.Count
        End Sub

        ''' <summary>
        ''' Nothing before the first MoveNext and after the walk ends.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return currentRow
            End Get
        End Property
    End Class


End Namespace
