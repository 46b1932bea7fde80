' Draws a scrollable list of Word items with optional count, score and weight-bar columns, and
' handles selection, dragging out and highlight-group actions on that list. m_words holds the
' display order, and m_selectedItems maps every listed word to its selected flag. AddWord,
' RemoveWord and Clear keep both collections in step, because painting, hit-testing and
' SelectedItems index the dictionary with each word from the list. Column positions are chained
' (WordPosX, CountPosX, ScorePosX, BarPosX), so each one depends on which earlier columns are
' shown. OnPaint recomputes m_wordsize from measured text, which shifts the later columns.
' BeginUpdate holds back sorting, resizing and painting until EndUpdate does them once.
Imports BELTETO.TextHighlighting

Public Class WordControl
    Inherits UserControl
    Protected m_words As New List(Of Word)
    ''' <summary>
    ''' Selection flag per word. It must contain a key for every word in m_words, since paint and
    ''' selection code index it directly and a missing key would throw.
    ''' </summary>
    Protected m_selectedItems As Dictionary(Of Word, Boolean)
    ''' <summary>
    ''' Pixel layout: left margin, word column width (recomputed on each paint), count and score
    ''' column widths, and the top offset of the first row.
    ''' </summary>
    Protected m_offset, m_wordsize, m_countsize, m_scoresize, m_rowoffset As Integer
    Protected m_mouseDown As Boolean
    Protected m_mouseDownPos As Point
    ''' <summary>
    ''' Shift and Ctrl state as reported by the last key event; read by left-click selection.
    ''' </summary>
    Protected m_shift, m_strg As Boolean
    Protected m_useCountBar As Boolean
    Protected m_wordSorter As IComparer(Of Word)
    Protected m_detailview, m_showCount, m_showScore, m_showWeightBar As Boolean
    ''' <summary>
    ''' True between BeginUpdate and EndUpdate. While it is set, adding words and changing the sort
    ''' skip sorting and repainting, and OnPaint draws nothing.
    ''' </summary>
    Protected m_update As Boolean
    Protected m_sortField As SortFielda
    ''' <summary>
    ''' Character limit passed to Word.WordMaxLen for both measuring and drawing word text.
    ''' </summary>
    Protected m_maxWordLen As Integer
    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.ResizeRedraw, True)
        AutoScroll = True
        AutoScrollMinSize = New Size(0, 100)
        SetSizeScroll()
        ' Clear creates both collections and runs SetSizeScroll and Invalidate, because m_update
        ' is still False here.
        Clear()
        m_maxWordLen = 60
        m_offset = 5
        m_wordsize = 100
        m_countsize = 55
        m_scoresize = 55
        m_showCount = False
        m_showScore = False
        m_showWeightBar = True
        m_rowoffset = 2
        m_useCountBar = False
        ' Score order is the default until SortField is set.
        m_wordSorter = New WordSorterScore
        Me.DoubleBuffered = True
        ' The strip receives this control and is rebuilt on every selection change through
        ' onSelectionChanged.
        m_strip = New WordListContextMenuStrip(Me)
        ContextMenuStrip = m_strip
    End Sub

    'So schön wie ein Hack eben ist ;-) In Controls welche child controls beinhalten ist dies notwendig
    'um das scrollen korrekt zu handeln
    Public Sub SetSizeScroll()
        ' Content height is the top offset plus one row and one spacing per word. For example, 10
        ' words in normal view give 2 + 10 * (20 + 1) = 212 pixels. Width 0 means no horizontal
        ' scroll extent is requested.
        Dim scrollheight As Integer = m_rowoffset + m_words.Count * (RowHeight + RowSpace)
        AutoScrollMinSize = New Size(0, scrollheight)
    End Sub

    Protected Overrides Sub OnScroll(se As ScrollEventArgs)
        MyBase.OnScroll(se)
        ' Rows are drawn offset by AutoScrollPosition, so every scroll needs a full repaint.
        Invalidate()
    End Sub

    Public Property DetailView As Boolean
        Get
            Return m_detailview
        End Get
        Set(value As Boolean)
            m_detailview = value
            ' Row height depends on detail view, so the scroll extent must be recomputed.
            SetSizeScroll()
            Invalidate()
        End Set
    End Property

    Public ReadOnly Property RowHeight As Integer
        Get
            ' Detail view doubles the row height to leave room for the versions line drawn below
            ' the word.
            If m_detailview Then
                Return 40
            Else
                Return 20
            End If
        End Get
    End Property

    Public ReadOnly Property RowSpace As Integer
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property WordPosX As Integer
        Get
            Return m_offset
        End Get
    End Property

    Public Property ShowCount As Boolean
        Get
            Return m_showCount

        End Get
        Set(value As Boolean)
            m_showCount = value
            Invalidate()
        End Set
    End Property

    Public Property ShowScore As Boolean
        Get
            Return m_showScore

        End Get
        Set(value As Boolean)
            m_showScore = value
            Invalidate()
        End Set
    End Property

    Public Property ShowWeightBar As Boolean
        Get
            Return m_showWeightBar

        End Get
        Set(value As Boolean)
            m_showWeightBar = value
            Invalidate()
        End Set
    End Property

    Public ReadOnly Property CountPosX As Integer
        Get
            Return WordPosX + m_wordsize
        End Get
    End Property

    Public ReadOnly Property ShowVersions As Boolean
        Get
            Return m_detailview
        End Get
    End Property

    Public ReadOnly Property ScorePosX As Integer
        Get
            ' The score column follows the count column only when counts are shown; otherwise it
            ' takes the count column's place.
            If m_showCount Then
                Return CountPosX + m_countsize
            Else
                Return CountPosX
            End If
        End Get
    End Property

    Public ReadOnly Property RowWidth As Integer
        Get
            ' Usable row width is the control width minus both margins and another 15 pixels. It
            ' bounds selection frames and is the right end of weight bars.
            Return Width - (2 * m_offset) - 15
        End Get
    End Property

    Public ReadOnly Property UseCountBar As Boolean
        Get
            Return m_useCountBar
        End Get
    End Property

    Public ReadOnly Property BarPosX As Integer
        Get
            ' The bar column follows the score column only when scores are shown.
            If m_showScore Then
                Return ScorePosX + m_scoresize
            Else
                Return ScorePosX
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list of word texts in the current display order; changing it does not affect
    ''' the control.
    ''' </summary>
    Public ReadOnly Property getWordLst As List(Of String)
        Get
            Dim lst As New List(Of String)
            For Each w As Word In m_words
                lst.Add(w.Word)
            Next
            Return lst
        End Get
    End Property

    Public ReadOnly Property getWordCount As List(Of Long)
        Get
            Dim lst As New List(Of Long)
            For Each w As Word In m_words
                lst.Add(w.WordCount)
            Next
            Return lst
        End Get
    End Property

    Public ReadOnly Property getWordScore As List(Of Long)
        Get
            Dim lst As New List(Of Long)
            For Each w As Word In m_words
                lst.Add(w.Score)
            Next
            Return lst
        End Get
    End Property

    ''' <summary>
    ''' The ...2 members select the descending variant of each sort; the header toggles between each
    ''' plain value and its ...2 value.
    ''' </summary>
    Public Enum SortFielda
        unknown = 0
        name = 1
        name2 = 4
        score = 2
        score2 = 5
        count = 3
        count2 = 6
    End Enum

    Public Enum Truncation
        none = 0
        left = 1
        right = 2
        both = 3
    End Enum

    Public Property SortField As SortFielda
        Get
            Return m_sortField
        End Get
        Set(value As SortFielda)
            m_sortField = value
            ' Each field maps to its comparer; unknown and any other value fall back to score
            ' order.
            Select Case m_sortField
                Case SortFielda.name : m_wordSorter = New WordSorterAlph

                Case SortFielda.name2 : m_wordSorter = New WordSorterAlphDesc
                Case SortFielda.count : m_wordSorter = New WordSorter

                Case SortFielda.count2 : m_wordSorter = New WordSorterDesc
                Case SortFielda.score : m_wordSorter = New WordSorterScore

                Case SortFielda.score2 : m_wordSorter = New WordSorterScoreDesc
                Case Else : m_wordSorter = New WordSorterScore

            End Select
            ' During an update, resorting and repainting are left to EndUpdate.
            If Not m_update Then
                Me.SortWords()
                Invalidate()
            End If
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If m_update Then Exit Sub
        If m_words.Count = 0 Then Exit Sub
        Dim g As Graphics = e.Graphics
        ' Shifts drawing by the scroll position so rows can be laid out in content coordinates.
        g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
        Dim zeile As Integer = m_rowoffset
        ' Reference maximum for bar scaling. It is replaced by the largest count or score, which
        ' the helpers raise to at least 1.
        Dim maxCount As Integer = 1000
        If m_useCountBar Then
            maxCount = GetMaxWordCount()
        Else
            maxCount = GetMaxWordScore()
        End If
        Dim maxwidth As Integer = 0
        ' Vertical text offset within a row, set once from the first word. It is 3 in detail view;
        ' otherwise the text is centered. For example, (20 - 13) / 2 = 3.5 with FontHeight 13,
        ' which integer conversion rounds to 4.
        Dim wordVersioncorr As Integer = -1
        Dim bkbrush, bkbrushodd As Brush
        bkbrush = New SolidBrush(Color.FromArgb(255, 248, 248, 248))
        bkbrushodd = New SolidBrush(Color.FromArgb(255, 240, 240, 240))
        ' The band covers one row plus its spacing; only Y changes from row to row.
        Dim bkRec As New Rectangle(1, 0, Width - 20, RowHeight + RowSpace)
        Dim ind As Integer = -1
        'Words
        For Each w As Word In m_words
            ind += 1
            bkRec.Y = zeile
            ' Even rows use the lighter gray.
            If ind Mod 2 = 0 Then
                e.Graphics.FillRectangle(bkbrush, bkRec)
            Else
                e.Graphics.FillRectangle(bkbrushodd, bkRec)
            End If
            Dim font As Font = GetFont(w)
            Dim size As SizeF = e.Graphics.MeasureString(w.WordMaxLen(m_maxWordLen), font)
            If wordVersioncorr = -1 Then
                If ShowVersions Then
                    wordVersioncorr = 3
                Else
                    wordVersioncorr = (RowHeight - Me.FontHeight) / 2
                End If

            End If
            Dim col As Color = GetForeColor(w)
            Using colBrush As New SolidBrush(col)
                ' Text is indented by IdentSpacing. A left click in the same indent area goes to
                ' the word itself rather than to selection.
                e.Graphics.DrawString(w.WordMaxLen(m_maxWordLen), font, colBrush, m_offset + w.IdentSpacing, zeile + wordVersioncorr)
            End Using
            If size.Width + w.IdentSpacing > maxwidth Then
                maxwidth = size.Width + w.IdentSpacing
            End If
            zeile += RowHeight + RowSpace

        Next
        bkbrush.Dispose()
        bkbrushodd.Dispose()
        ' The word column width comes from this paint's measurements plus 5 pixels. CountPosX,
        ' ScorePosX and BarPosX, and therefore the header titles, follow the longest word.
        m_wordsize = maxwidth + 5
        zeile = m_rowoffset
        For Each w As Word In m_words
            Dim col As Color = GetForeColor(w)
            Dim backcolor As Color = GetBackColor(w)
            Dim rowBrush As New SolidBrush(col)
            ' Selected rows get a translucent white overlay and a black frame.
            If Me.m_selectedItems(w) Then
                Dim selBrush As Brush = New SolidBrush(Color.FromArgb(100, Color.White))
                e.Graphics.FillRectangle(selBrush, m_offset, zeile, RowWidth, RowHeight)
                e.Graphics.DrawRectangle(Pens.Black, m_offset, zeile, RowWidth, RowHeight)
                selBrush.Dispose()
            End If
            If ShowVersions Then
                ' Versions are drawn at the bottom of the row, leaving the same gap to the bottom
                ' edge that wordVersioncorr leaves at the top.
                Dim s As String = w.VersionStr
                Dim sf As New StringFormat(StringFormatFlags.NoWrap)
                e.Graphics.DrawString(s, Font,
                                      rowBrush, m_offset + w.IdentSpacing,
                                      zeile + RowHeight - (e.Graphics.MeasureString(s, Font).Height + wordVersioncorr),
                                      sf)
                sf.Dispose()
            End If
            If ShowCount Then
                e.Graphics.DrawString(w.WordCount.ToString, Font, rowBrush, CountPosX, zeile + wordVersioncorr)
            End If
            If ShowScore Then
                e.Graphics.DrawString(w.Score.ToString, Font, rowBrush, ScorePosX, zeile + wordVersioncorr)
            End If

            Dim backbrush As New SolidBrush(backcolor)
            ' The style-colored marker in the indent area is drawn only when the indent is wider
            ' than 5 pixels.
            If w.IdentSpacing > 5 Then
                e.Graphics.FillRectangle(backbrush, New Rectangle(m_offset + 2, zeile + wordVersioncorr, w.IdentSpacing - 5, RowHeight - (2 * wordVersioncorr)))
            End If
            If ShowWeightBar Then
                Dim brec As Rectangle
                If m_useCountBar Then
                    ' Bar length is the value's share of the maximum times the space from BarPosX
                    ' to RowWidth. For example, count 5 of max 20 with 200 pixels gives 50. The
                    ' division is floating-point before conversion to Integer.
                    Dim barw As Integer = (w.WordCount / maxCount) * (RowWidth - BarPosX)
                    brec = New Rectangle(BarPosX, zeile + wordVersioncorr, barw, FontHeight)
                Else
                    Dim barw As Integer = (w.Score / maxCount) * (RowWidth - BarPosX)
                    brec = New Rectangle(BarPosX, zeile + wordVersioncorr, barw, FontHeight)
                End If
                e.Graphics.FillRectangle(backbrush, brec)
            End If
            backbrush.Dispose()
            rowBrush.Dispose()
            zeile += RowHeight + RowSpace
        Next
    End Sub

    Protected Function GetFont(ByVal word As Word) As Font
        ' Without a style the control's own font is used; with one, the style derives its font
        ' from it.
        Dim style = word.GetStyle
        If style Is Nothing Then
            Return Font
        Else
            Return style.GetWindowsFont(Me.Font)
        End If
    End Function

    Protected Function GetBackColor(ByVal word As Word) As Color
        Dim style As BELTETO.TextFormatting.FormatStyle = word.GetStyle()
        If style Is Nothing Then
            ' Unstyled words get a light gray marker and bar.
            Return Color.LightGray
        Else
            Return style.BackColor.WindowsColor
        End If
    End Function

    Protected Function GetForeColor(ByVal word As Word) As Color
        Dim style As BELTETO.TextFormatting.FormatStyle = word.GetStyle()
        If style Is Nothing Then
            Return Color.Black
        Else
            Return style.ForeColor.WindowsColor
        End If
    End Function

    Protected Function GetMaxWordCount() As Integer
        Dim max As Integer = 0
        For Each w As Word In m_words
            If w.WordCount > max Then
                max = w.WordCount
            End If
        Next
        ' An empty list or only non-positive values give 1, so bar scaling never divides by zero.
        If max = 0 Then max = 1
        Return max
    End Function

    Protected Function GetMaxWordScore() As Integer
        Dim max As Integer = 0
        For Each w As Word In m_words
            If w.Score > max Then
                max = w.Score
            End If
        Next
        If max = 0 Then max = 1
        Return max
    End Function

    Protected m_strip As WordListContextMenuStrip
    Public Event SelectionChanged()
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Converts to content coordinates so the row index matches the painted rows after
        ' scrolling.
        Dim loc As New Point(e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y)
        SetMouseDown(loc)
        Dim mod_ As Integer
        ' Row index from the vertical position. For example, y = 45 in normal view gives (45 - 2)
        ' \ 21 = 2. The remainder is not used.
        Dim ind As Integer = Math.DivRem(loc.Y - m_rowoffset, (RowHeight + RowSpace), mod_)
        ' Clicks below the last row change nothing beyond recording the mouse-down point.
        If ind < m_words.Count Then
            Dim item As Word = m_words(ind)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' A right click on an already selected row keeps the whole selection for the
                ' context menu; otherwise it selects only that row.
                If Not m_selectedItems(item) Then
                    DeselectAll()
                    m_selectedItems(item) = True
                    onSelectionChanged()
                    Invalidate()
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

                ' A click inside the indent area is passed to the word instead of changing the
                ' selection. The test uses the unscrolled X, since rows only scroll vertically.
                If m_offset <= e.X And e.X <= m_offset + item.IdentSpacing Then
                    item.Click()
                Else


                    ' Shift toggles every row, inclusive, from the first selected entry found in
                    ' the dictionary to the clicked row, walking up or down as needed. With
                    ' nothing selected, the range is just the clicked row.
                    If m_shift Then
                        Dim ind2 As Integer = -1
                        For Each kvp As KeyValuePair(Of Word, Boolean) In m_selectedItems
                            If kvp.Value Then
                                ind2 = m_words.IndexOf(kvp.Key)
                                Exit For
                            End If
                        Next
                        If ind2 = -1 Then ind2 = ind
                        Dim step_ As Integer = 1
                        If ind2 > -1 And ind < ind2 Then
                            step_ = -1
                        End If
                        For i As Integer = ind2 To ind Step step_
                            m_selectedItems(m_words(i)) = Not m_selectedItems(m_words(i))
                        Next
                    ElseIf m_strg Then
                        m_selectedItems(m_words(ind)) = Not m_selectedItems(item)
                    Else
                        ' A plain click replaces the selection with the clicked row.
                        DeselectAll()
                        m_selectedItems(item) = True
                    End If
                    onSelectionChanged()
                    Invalidate()
                End If
            End If
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Public Sub DeselectAll()
        For Each w As Word In m_words
            m_selectedItems(w) = False
        Next
    End Sub

    ''' <summary>
    ''' Listeners are notified first; then the context menu is rebuilt for the new selection.
    ''' </summary>
    Protected Sub onSelectionChanged()
        RaiseEvent SelectionChanged()
        m_strip.CreateMenu(Me)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        SetMouseUp()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            ' A drag starts once the pointer, in content coordinates, is more than 10 pixels from
            ' the mouse-down point on either axis.
            If m_mouseDown Then
                Dim dx As Integer = e.X - AutoScrollPosition.X - m_mouseDownPos.X
                Dim dy As Integer = e.Y - AutoScrollPosition.Y - m_mouseDownPos.Y
                Console.WriteLine(dx.ToString & " " & dy.ToString)
                If dx > 10 Or dx < -10 Or dy > 10 Or dy < -10 Then
                    Dim dragstr As String = ""
                    Dim dragSynonyms As New List(Of Synonym)
                    ' A group without schema that owns the dragged synonyms.
                    Dim synGrp As New SynonymGroup(Nothing, "", Nothing)
                    ' Each selected word adds a wildcard synonym *word* and one synonym per
                    ' version. Versions are also collected as comma-terminated text, e.g. versions
                    ' a and b give "a,b,".
                    For Each kvp As KeyValuePair(Of Word, Boolean) In m_selectedItems
                        If kvp.Value Then
                            dragSynonyms.Add(New Synonym(synGrp, "*" & kvp.Key.Word & "*", False))
                            For Each wver As WordVersion In kvp.Key.GetVersions
                                dragstr &= wver.Version & ","
                                dragSynonyms.Add(New Synonym(synGrp, wver.Version, False))
                            Next
                        End If
                    Next

                    If dragSynonyms.Count > 0 Then
                        Dim d As New DataObject()
                        ' The synonym list is offered under the format name "Synonyms"; plain text
                        ' is added only when some version exists.
                        d.SetData("Synonyms", dragSynonyms)
                        If Not String.IsNullOrEmpty(dragstr) Then
                            d.SetText(dragstr)
                        End If
                        DoDragDrop(d, DragDropEffects.All)
                        ' DoDragDrop returns when the drop ends, and resetting the mouse-down
                        ' state stops the next move from starting another drag.
                        SetMouseUp()
                    End If
                End If
            End If
            MyBase.OnMouseMove(e)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Modifier state is refreshed on every key press and release.
        m_shift = e.Shift
        m_strg = e.Control
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        m_shift = e.Shift
        m_strg = e.Control
    End Sub

    ''' <summary>
    ''' Returns the first selected word in display order, or Nothing when none is selected.
    ''' </summary>
    Protected Function GetFirstSelectedItem() As Word
        For Each w As Word In m_words
            If m_selectedItems(w) Then
                Return w
            End If
        Next
        Return Nothing
    End Function

    Protected Sub SetMouseUp()
        m_mouseDown = False
        m_mouseDownPos = New Point
    End Sub

    Protected Sub SetMouseDown(ByVal mouseDownPos As Point)
        m_mouseDown = True
        m_mouseDownPos = mouseDownPos
    End Sub

    Public Sub AddWord(ByVal word As Word)
        ' Duplicates are ignored; checking the dictionary keeps list and dictionary in step.
        If Not m_selectedItems.ContainsKey(word) Then
            m_selectedItems.Add(word, False)
            m_words.Add(word)
            If Not m_update Then
                SortWords()
                Invalidate()
                SetSizeScroll()
            End If


        End If

    End Sub

    Public Sub SortWords()
        m_words.Sort(m_wordSorter)
    End Sub

    Public Sub BeginUpdate()
        m_update = True
    End Sub

    ''' <summary>
    ''' Performs the work held back since BeginUpdate: sort, scroll size and repaint. Calls do not
    ''' nest, so one EndUpdate ends any number of BeginUpdate calls.
    ''' </summary>
    Public Sub EndUpdate()
        m_update = False
        SortWords()

        SetSizeScroll()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Removing a word that is not listed leaves both collections unchanged.
    ''' </summary>
    Public Sub RemoveWord(ByVal word As Word)
        m_selectedItems.Remove(word)
        m_words.Remove(word)
        If Not m_update Then
            SetSizeScroll()
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Finds the first WordSynonym whose Synonym equals syn and removes it through the Word
    ''' overload; without a match nothing changes.
    ''' </summary>
    Public Sub RemoveWord(ByVal syn As Synonym)
        Dim synonym As WordSynonym = Nothing
        For Each w In m_words
            synonym = TryCast(w, WordSynonym)
            If synonym IsNot Nothing Then
                If syn.Equals(synonym.Synonym) Then
                    Exit For
                End If
            End If
            ' Reset so that finishing the loop without a match leaves Nothing rather than the last
            ' item checked.
            synonym = Nothing
        Next
        If synonym IsNot Nothing Then
            RemoveWord(synonym)
            If Not m_update Then
                SetSizeScroll()
                Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same search as the Synonym overload, matching WordSynonymGroup entries by their
    ''' SynonymGroup.
    ''' </summary>
    Public Sub RemoveWord(ByVal synGrp As SynonymGroup)
        Dim groupWord As WordSynonymGroup = Nothing
        For Each w In m_words
            groupWord = TryCast(w, WordSynonymGroup)
            If groupWord IsNot Nothing Then
                If synGrp.Equals(groupWord.SynonymGroup) Then
                    Exit For
                End If
            End If
            groupWord = Nothing
        Next
        If groupWord IsNot Nothing Then
            RemoveWord(groupWord)
            If Not m_update Then
                SetSizeScroll()
                Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces both collections, which drops the selection as well.
    ''' </summary>
    Public Sub Clear()
        m_selectedItems = New Dictionary(Of Word, Boolean)
        m_words = New List(Of Word)
        If Not m_update Then
            SetSizeScroll()
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Selected words in display order, as a new array.
    ''' </summary>
    Public ReadOnly Property SelectedItems As Word()
        Get
            Dim sItems As New List(Of Word)
            For Each w As Word In m_words
                If m_selectedItems(w) Then
                    sItems.Add(w)
                End If
            Next
            Return sItems.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Handlers receive only the project flag and must read the selection themselves.
    ''' </summary>
    Public Event AddToSW(project As Boolean)

    Public Sub AddSelectedWordsToStopWord(project As Boolean)
        RaiseEvent AddToSW(project)
    End Sub


    ''' <summary>
    ''' Only exact WordSynonymGroup and WordAnonymous types are counted. A selection of plain words
    ''' only adds synonyms to synGroup, or to a new group in the default schema named after the
    ''' first word. A selection of groups only clears each group's schema. A mixed or empty
    ''' selection does nothing.
    ''' </summary>
    Public Sub AddOrRemoveSelectedWordsToHL(Optional ByVal synGroup As SynonymGroup = Nothing, Optional ByVal trunc As Truncation = Truncation.none)
        Dim sel As Word() = SelectedItems

        If sel.Length = 0 Then
            Exit Sub
        End If
        Dim sgr As New List(Of WordSynonymGroup)
        Dim words As New List(Of WordAnonymous)
        For Each w As Word In sel
            If w.GetType Is GetType(WordSynonymGroup) Then
                sgr.Add(w)
            End If
            If w.GetType Is GetType(WordAnonymous) Then
                words.Add(w)
            End If
        Next
        If sgr.Count = 0 AndAlso words.Count > 0 Then
            Dim title As String = "New Group"
            title = words(0).Word
            If synGroup Is Nothing Then
                synGroup = New SynonymGroup(Schema.Default, title, Nothing)
            End If
            For Each w In words
                ' Each word, and each version that differs from it, becomes a synonym wrapped in
                ' asterisks per trunc. For example, right truncation of "test" gives "test*".
                title = GetTruncated(w.Word, trunc)
                Dim lsyn As New Synonym(synGroup, title, False)
                For Each wver In w.GetVersions
                    If wver.Version = w.Word Then Continue For
                    title = GetTruncated(wver.Version, trunc)
                    lsyn = New Synonym(synGroup, title, False)
                Next
            Next
        ElseIf words.Count = 0 AndAlso sgr.Count > 0 Then
            For Each w As WordSynonymGroup In sgr
                w.SynonymGroup.Schema = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds a leading, trailing or both-sided asterisk; none or any other value returns expr
    ''' unchanged.
    ''' </summary>
    Private Function GetTruncated(expr As String, trunc As Truncation) As String
        Select Case trunc
            Case Truncation.left
                Return "*" + expr
            Case Truncation.right
                Return expr + "*"
            Case Truncation.both
                Return "*" + expr + "*"
            Case Else
                Return expr
        End Select

    End Function

    ''' <summary>
    ''' Opens the editor for the first selected synonym or group only, skipping over other selected
    ''' words.
    ''' </summary>
    Public Sub ShowEditSelectedHLItem()
        For Each item As Word In SelectedItems
            Dim synItem As WordSynonym = TryCast(item, WordSynonym)
            If synItem IsNot Nothing Then
                synItem.Synonym.ShowDialog(True)
                Exit For
            End If
            Dim synGrp As WordSynonymGroup = TryCast(item, WordSynonymGroup)
            If synGrp IsNot Nothing Then
                synGrp.SynonymGroup.ShowDialog(True)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Built from the dictionary, so the order follows dictionary enumeration rather than display
    ''' order.
    ''' </summary>
    Public Function GetSelection() As WordControlSelection
        Dim selectedWords As New List(Of Word)
        For Each kvp As KeyValuePair(Of Word, Boolean) In m_selectedItems
            If kvp.Value Then
                selectedWords.Add(kvp.Key)
            End If
        Next
        Dim res As New WordControlSelection
        res.Init(selectedWords)
        Return res
    End Function

End Class
