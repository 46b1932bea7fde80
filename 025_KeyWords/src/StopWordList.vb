' A DataGridView lists the stop words of a SubWordList, with one language column and one word
' column. The rows shown are filtered by a per-language on/off dictionary and, optionally, by a
' text Filter. ShowList copies the stop words, counts them per language, relabels the external
' language checkboxes and then rebuilds the rows through InitList. The checkbox handler,
' ShowAllLng and the row filter all share m_lngFilter, so the caller must call
' AddLngFilterCheckBox and set List before ShowList. Selected rows can be dragged out as
' "SipAssTerms" data.
Imports SipControls2
Imports LngSelect

Public Class StopWordList
    Inherits DataGridView
    
    ''' <summary>
    ''' This must be assigned through List before ShowList or RefeshLngCbCount is called, because
    ''' both read it without a check.
    ''' </summary>
    Protected m_list As SubWordList
    Protected m_maxCnt As Long
    ''' <summary>
    ''' When True, rows dragged out with a Move result are removed from the grid after the drop.
    ''' </summary>
    Protected m_hideRelatedTerms As Boolean

    Protected colStopword As DataGridViewTextBoxColumn
    Protected colLng As DataGridViewTextBoxColumn


    Public Sub New()
        MyBase.New()
        AddColumns()

        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False
        Me.BackgroundColor = SystemColors.Control
        Me.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridColor = SystemColors.Control
        Me.RowHeadersVisible = False
        Me.ScrollBars = ScrollBars.Vertical
        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.Font = New Font("Verdana", 9)

        ' These are created in the constructor so LngEnabled and AddLngFilterCheckBox work before
        ' any list is shown.
        m_lngFilter = New Dictionary(Of String, Boolean)
        m_lngFilterCbList = New List(Of CheckBox)

    End Sub


    ''' <summary>
    ''' The press state and position are used by OnMouseMove to decide when a drag starts.
    ''' </summary>
    Protected m_mouseDown As Boolean
    Protected m_mouseDownPos As Point
    ''' <summary>
    ''' This is set when the press lands on an already selected row, so the base selection handling
    ''' is deferred until mouse up.
    ''' </summary>
    Protected m_mouseOnSelection As Boolean

    Protected m_filterActive As Boolean
    Public Property FilterActive() As Boolean
        Get
            Return m_filterActive
        End Get
        Set(ByVal value As Boolean)
            m_filterActive = value
        End Set
    End Property

    Protected m_filter As Filter
    Public Property Filter() As Filter
        Get
            Return m_filter
        End Get
        Set(ByVal value As Filter)
            m_filter = value
        End Set
    End Property

    Protected m_lngFilter As Dictionary(Of String, Boolean)
    Protected m_lngFilterCbList As List(Of CheckBox)
    Protected m_showAllLng As Boolean
    ''' <summary>
    ''' Setting True marks every known language as enabled. Setting False leaves the per-language
    ''' choices as they are and does not redraw the grid.
    ''' </summary>
    Public Property ShowAllLng() As Boolean
        Get
            Return m_showAllLng
        End Get
        Set(ByVal value As Boolean)
            m_showAllLng = value
            If m_showAllLng Then EnableAllLng()
        End Set
    End Property

    Public Property List() As SubWordList
        Get
            Return m_list
        End Get
        Set(ByVal value As SubWordList)
            m_list = value
        End Set
    End Property

    ''' <summary>
    ''' A language that is not in the dictionary reads as disabled, and setting it adds the key.
    ''' Neither direction refreshes the grid.
    ''' </summary>
    Default Public Property LngEnabled(ByVal lng As String) As Boolean
        Get
            Return m_lngFilter.ContainsKey(lng) AndAlso m_lngFilter(lng)
        End Get
        Set(ByVal value As Boolean)
            If m_lngFilter.ContainsKey(lng) Then
                m_lngFilter(lng) = value
            Else
                m_lngFilter.Add(lng, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Order matters: RefreshExternalCheckBoxes assigns languages to these checkboxes by their
    ''' position in this list.
    ''' </summary>
    Public Sub AddLngFilterCheckBox(ByVal cbs As CheckBox())
        For Each cb As CheckBox In cbs
            m_lngFilterCbList.Add(cb)

            AddHandler cb.CheckedChanged, New EventHandler(AddressOf CheckedChanged)
        Next
    End Sub

    Public Event ShowAllChanged()
    ''' <summary>
    ''' Only visible checkboxes whose Tag holds a language string, as set by
    ''' RefreshExternalCheckBoxes, update the filter. Unchecking any language turns off show-all and
    ''' raises ShowAllChanged so the owner can update its own control.
    ''' </summary>
    Public Sub CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim cb As CheckBox = TryCast(sender, CheckBox)
        If Not cb Is Nothing AndAlso cb.Visible Then
            Dim lng As String = TryCast(cb.Tag, String)
            If Not lng Is Nothing Then
                If Not m_lngFilter.ContainsKey(lng) Then
                    m_lngFilter.Add(lng, cb.Checked)
                Else
                    m_lngFilter(lng) = cb.Checked
                End If
                If Not cb.Checked Then
                    m_showAllLng = False
                    RaiseEvent ShowAllChanged()
                End If
            End If
        End If
        ' When show-all is still on, the grid already shows every language, so it is not rebuilt.
        If Not m_showAllLng Then ShowList()
    End Sub

    Public Sub EnableAllLng()
        If m_showAllLng Then
            ' A new dictionary is built instead of assigning to entries while enumerating
            ' m_lngFilter, which would throw InvalidOperationException.
            Dim newDict As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)()
            For Each kvp As KeyValuePair(Of String, Boolean) In m_lngFilter
                newDict.Add(kvp.Key, True)
            Next
            m_lngFilter = newDict
        End If
    End Sub

    Public Sub ShowList()

        Dim swList As List(Of Stopword) = New List(Of Stopword)
        m_list.CopyStopwords(swList, "")

        ' Every known language is seeded with 0 so languages without words keep a checkbox. For
        ' example, filter {de, en} and words en, en, fr give de 0, en 2, fr 1.
        Dim newLngDict As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
        For Each kvp As KeyValuePair(Of String, Boolean) In m_lngFilter
            newLngDict.Add(kvp.Key, 0)
        Next
        For Each sw As Stopword In swList
            ' Words with no language are never counted, and the filter below also drops them.
            If sw.Lng Is Nothing Then Continue For
            If Not newLngDict.ContainsKey(sw.Lng) Then
                newLngDict.Add(sw.Lng, 1)
            Else
                newLngDict(sw.Lng) += 1
            End If
        Next

        ' This can add newly seen languages to m_lngFilter as enabled, so it must run before
        ' filtering, or words in new languages would be hidden.
        RefreshExternalCheckBoxes(newLngDict)

        If Not m_showAllLng Then
            Dim swToShow As List(Of Stopword) = New List(Of Stopword)
            For Each sw As Stopword In swList
                ' A word is kept only if its language has an explicit True entry.
                If sw.Lng IsNot Nothing AndAlso m_lngFilter.ContainsKey(sw.Lng) AndAlso m_lngFilter(sw.Lng) Then
                    swToShow.Add(sw)
                End If
            Next
            swList = swToShow
        End If

        InitList(swList.ToArray())
    End Sub

    ''' <summary>
    ''' The same counting as ShowList, but it only relabels the checkboxes and leaves the rows
    ''' untouched.
    ''' </summary>
    Public Sub RefeshLngCbCount()
        Dim swList As List(Of Stopword) = New List(Of Stopword)
        m_list.CopyStopwords(swList, "")

        Dim newLngDict As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
        For Each kvp As KeyValuePair(Of String, Boolean) In m_lngFilter
            newLngDict.Add(kvp.Key, 0)
        Next
        For Each sw As Stopword In swList
            If sw.Lng Is Nothing Then Continue For
            If Not newLngDict.ContainsKey(sw.Lng) Then
                newLngDict.Add(sw.Lng, 1)
            Else
                newLngDict(sw.Lng) += 1
            End If
        Next

        RefreshExternalCheckBoxes(newLngDict)

    End Sub

    Public Sub RefreshExternalCheckBoxes(ByVal lngCntDict As Dictionary(Of String, Integer))
        ' Checkboxes are paired with dictionary entries in the dictionary's enumeration order.
        ' Leftover checkboxes are hidden and cleared, and languages beyond the checkbox count get
        ' no checkbox.
        Dim lngCntDictEnum As Dictionary(Of String, Integer).Enumerator = lngCntDict.GetEnumerator()
        For i As Integer = 0 To m_lngFilterCbList.Count - 1
            Dim cb As CheckBox = m_lngFilterCbList(i)
            If lngCntDictEnum.MoveNext() Then
                Dim lng As String = lngCntDictEnum.Current.Key
                Dim cnt As Integer = lngCntDictEnum.Current.Value
                cb.Text = WordList.GetLngName(lng) & " (" & cnt.ToString() & ")"
                cb.Tag = lng
                cb.Visible = True
                If Not m_lngFilter.ContainsKey(lng) Then
                    m_lngFilter.Add(lng, True)
                End If
                ' Visible is set first, so if this changes Checked, the CheckedChanged handler
                ' runs and writes the same value back into m_lngFilter.
                cb.Checked = m_lngFilter(lng)
            Else
                cb.Tag = Nothing
                cb.Text = ""
                cb.Visible = False
            End If
        Next

    End Sub


    ''' <summary>
    ''' The grid is cleared and rebuilt in the given order. When FilterActive is True, m_filter must
    ''' be set, and words failing DoesMatch are skipped.
    ''' </summary>
    Public Sub InitList(ByVal stopwords As Stopword())

        Rows.Clear()

        For Each sword As Stopword In stopwords
            If m_filterActive AndAlso Not m_filter.DoesMatch(sword.StopWord) Then Continue For
            Dim row As StopWordRow = New StopWordRow(sword)
            Me.Rows.Add(row)
        Next

    End Sub

    Protected Overloads Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim hi As DataGridView.HitTestInfo = Me.HitTest(e.X, e.Y)
        ' Deferring the base handling here keeps a multi-row selection intact so it can be dragged
        ' as a whole.
        If hi.RowIndex > -1 AndAlso Me.Rows(hi.RowIndex).Selected Then
            ' Derived class responsibility when this condition met
            m_mouseOnSelection = True
        Else
            ' Allow base class to process event
            MyBase.OnMouseDown(e)
        End If
        m_mouseDown = True
        ' The press point is the origin that HasLeftDragRectange measures from.
        m_mouseDownPos = e.Location
    End Sub

    Protected Overloads Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_mouseDown = False
        m_mouseDownPos = New Point()

        ' If the press was on a selection and no drag started, the deferred mouse down is replayed
        ' on release so the click selects just the clicked row.
        If m_mouseOnSelection Then
            m_mouseOnSelection = False

            ' Derived class responsibility to de-select all but
            ' current row when mouse was down on a current selection.
            MyBase.OnMouseDown(e)
        End If
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overloads Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        m_mouseDown = False
        m_mouseDownPos = New Point()
    End Sub

    Public Function GetSelectedStopwords() As Stopword()
        Dim stopwords As List(Of Stopword) = New List(Of Stopword)
        For Each row As StopWordRow In Me.SelectedRows
            stopwords.Add(row.Stw)
        Next
        Return stopwords.ToArray()
    End Function

    Public Function GetSelectedRows() As StopWordRow()
        Dim rows As List(Of StopWordRow) = New List(Of StopWordRow)
        For Each row As StopWordRow In Me.SelectedRows
            rows.Add(row)
        Next
        Return rows.ToArray()
    End Function

    'to init the drag
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        Try
            ' A drag starts once the pointer moves more than 10 pixels from the press point on
            ' either axis, and only while the button is still recorded as down.
            If m_mouseDown AndAlso Me.HasLeftDragRectange(e.Location) Then

                Dim data As DataObject
                Dim stWords As Stopword() = Me.GetSelectedStopwords()
                data = New DataObject()

                ' A single word is also offered as plain text so ordinary text targets can accept
                ' it, while every selected word goes under the "SipAssTerms" format.
                If stWords.Length = 1 Then data.SetText(stWords(0).StopWord)
                data.SetData("SipAssTerms", stWords)

                ' Defeat matching to prevent infinite loop
                m_mouseDown = False

                ' DoDragDrop returns the effect chosen by the drop target once the drag ends.
                Dim eff As DragDropEffects = Me.DoDragDrop(data, DragDropEffects.All)
                If (eff = DragDropEffects.Move AndAlso m_hideRelatedTerms) Then
                    Me.RemoveSelectedRows()
                End If
            End If
        Catch ex As System.Exception
            ' Errors from building or running the drag are reported instead of escaping the mouse
            ' handler.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Protected Function HasLeftDragRectange([pt] As Point) As Boolean

        ' For example, a press at (100,50) and a move to (105,62) give dx 5 and dy 12, so the
        ' method returns True.
        Dim dx As Integer = Math.Abs(m_mouseDownPos.X - pt.X)
        Dim dy As Integer = Math.Abs(m_mouseDownPos.Y - pt.Y)
        If dx > 10 OrElse dy > 10 Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub UnSelectAll()
        Me.ClearSelection()
    End Sub


    Private Sub RemoveSelectedRows()
        ' The rows are collected first because removing rows while enumerating SelectedRows would
        ' change that collection mid-loop.
        Dim rowToDelte As List(Of StopWordRow) = New List(Of StopWordRow)
        For Each row As StopWordRow In Me.SelectedRows
            rowToDelte.Add(row)
        Next
        For Each row As StopWordRow In rowToDelte
            Rows.Remove(row)
        Next
    End Sub


#Region "col"

    Protected Sub AddColumns()
        Columns.Clear()
        ' In Fill mode the weights 120 and 300 give the language column about 29% of the width.
        AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Me.colLng = New DataGridViewTextBoxColumn()
        colStopword = New DataGridViewTextBoxColumn()
        colLng.HeaderText = LocalisationDb.GetLng(58)
        colLng.FillWeight = 120
        colLng.Name = "colLng"
        colStopword.FillWeight = 300
        colStopword.HeaderText = LocalisationDb.GetLng(2564)
        colStopword.Name = "colStopword"

        Me.Columns.AddRange(New DataGridViewColumn() {colLng, colStopword})
    End Sub

#End Region

End Class

''' <summary>
''' Each row is bound to one Stopword and shows its language name and word. GetSelectedStopwords and
''' GetSelectedRows cast every selected row to this type.
''' </summary>
Public Class StopWordRow
    Inherits DataGridViewRow

    Protected m_sw As Stopword

    Public Sub New(ByVal sw As Stopword)
        MyBase.New()
        m_sw = sw
        Init()
    End Sub

    Public Sub Init()
        ' A row that already has two cells gets the raw Lng value in its first cell. A new row
        ' gets the display name from WordList.GetLngName.
        If Me.Cells.Count = 2 Then
            Cells(0).Value = m_sw.Lng
            Cells(1).Value = m_sw.StopWord
        Else
            Dim cell As DataGridViewTextBoxCell = New DataGridViewTextBoxCell()
            cell.Value = WordList.GetLngName(m_sw.Lng)
            Me.Cells.Add(cell)
            Dim cellv As DataGridViewTextBoxCell = New DataGridViewTextBoxCell()
            cellv.Value = m_sw.StopWord
            Me.Cells.Add(cellv)
        End If
    End Sub

    ''' <summary>
    ''' Assigning a new Stopword does not update the cells until Init is called again.
    ''' </summary>
    Public Property Stw() As Stopword
        Get
            Return m_sw
        End Get
        Set(ByVal value As Stopword)
            m_sw = value
        End Set
    End Property

    ''' <summary>
    ''' The row must belong to a grid, because DataGridView is Nothing for a detached row and this
    ''' line would then throw NullReferenceException.
    ''' </summary>
    Public Sub Remove()
        Me.DataGridView.Rows.Remove(Me)
    End Sub

End Class
