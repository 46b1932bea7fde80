' Shows a ranked list of the top IPC or CPC classes for a server table, lets the user tick
' classes, and passes the ticked ones to ChartCreator as an overall or per-year chart. Start or
' StartPerYear stores the settings, prepares the shared FormTopClass on its UI thread, and starts
' a worker thread. That thread marshals each grid-building step back onto the form through Invoke,
' in the order columns, loading bar, rows, then hiding the loading bar. _isYearAnalise picks which
' of the two class collections every later step reads. When the form reports a new class level,
' the classes are fetched again from the server and the same Start path runs again.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports IxsaLix.Types.Analyse
Imports IxsaLix.Controls
Imports IxsaLix.Types
Imports IxsaLix.Handlers
Imports IxsaLix.Diagnostics
Imports LngSelect
Imports IPCSelect


Namespace Classification
    Public Class ClassificationAnalise

#Region "Private Variables"

        ''' <summary>
        ''' Per-year input keyed by a Long class id; used only when _isYearAnalise is True, and
        ''' replaced on the worker thread by THREAD_StartPerYear.
        ''' </summary>
        Private _classPerYearLst As New Dictionary(Of Long, ClassPerYearEty)
        ''' <summary>
        ''' Overall input; used only when _isYearAnalise is False, and replaced on the worker thread
        ''' by THREAD_Start.
        ''' </summary>
        Private _classLst As New List(Of ClassEty)

        ''' <summary>
        ''' Date type kept from StartPerYear so a level change can request the same per-year data
        ''' again and the per-year chart gets the same setting.
        ''' </summary>
        Private _dteType As AnalyseDate

        ''' <summary>
        ''' Kept so a level change and the chart creation reuse the flags the analysis was started
        ''' with.
        ''' </summary>
        Private _isMemberbased As Boolean
        Private _isIpc As Boolean

        ''' <summary>
        ''' Year bounds are set only by StartPerYear and are read back only when a per-year analysis
        ''' is reloaded at another level.
        ''' </summary>
        Private _startYear As Short
        Private _endYear As Short

        ''' <summary>
        ''' Its Id goes into every server request made on a level change.
        ''' </summary>
        Private _user As User

        Private _svrTabId As Long

        ''' <summary>
        ''' Chooses between the per-year and the overall collection in row building, in the OK
        ''' handler and in the level-change handlers.
        ''' </summary>
        Private _isYearAnalise As Boolean

#End Region

#Region "Objects"

        ''' <summary>
        ''' Declared WithEvents, so the Handles clauses below stay attached even when Start replaces
        ''' the form with a new instance.
        ''' </summary>
        Private WithEvents _topClassFrm As New FormTopClass
        Private WithEvents _chartCrtr As New ChartCreator
        ''' <summary>
        ''' Server access used only by the level-change handlers; it is recreated there if it is
        ''' Nothing.
        ''' </summary>
        Private _svrTopCls As New SipServerComm.SpecificClasses.Analyse.ServerTopClassification

#End Region

#Region "Methodes"

        ''' <summary>
        ''' Entry point for the overall analysis. The form is set up on its own thread first, so
        ''' PrepareForm clears the grid before the worker starts refilling it. A memLst of Nothing
        ''' turns the member-list mode of the form off.
        ''' </summary>
        Public Sub Start(ByVal user As User, ByVal clsList As List(Of ClassEty), ByVal isMemberbased As Boolean, ByVal isIpc As Boolean, ByVal memLst() As Long, ByVal svrTabId As Long)

            _isYearAnalise = False

            _isMemberbased = isMemberbased
            _isIpc = isIpc
            _user = user
            _svrTabId = svrTabId


            ' A closed form is disposed and cannot be shown again, so a fresh one is created; the
            ' Handles clauses move to the new instance automatically.
            If _topClassFrm Is Nothing Or _topClassFrm.IsDisposed Then
                _topClassFrm = New FormTopClass
            End If


            'Allgemeine Einstellungen vornehmen
            If _topClassFrm.InvokeRequired Then
                _topClassFrm.Invoke(New ThreeParameterHandler(AddressOf PrepareForm), New Object() {memLst, _svrTabId, isIpc})
            Else
                PrepareForm(memLst, _svrTabId, isIpc)
            End If

            ' The list is built off the calling thread, but every step that touches controls is
            ' marshalled back through Invoke in BuildClassLst.
            Dim t1 As New Threading.Thread(Sub() THREAD_Start(clsList, isIpc))
            t1.Start()

        End Sub

        ''' <summary>
        ''' Entry point for the per-year analysis. It follows the same order as Start but also
        ''' stores the year range and date type that a later level change needs for its server
        ''' request.
        ''' </summary>
        Public Sub StartPerYear(ByVal user As User, ByVal clsLst As Dictionary(Of Long, ClassPerYearEty), ByVal isMemberbased As Boolean, ByVal startYear As Short, ByVal endYear As Short, ByVal isIpc As Boolean, ByVal dteType As AnalyseDate, ByVal memLst() As Long, ByVal svrTabId As Long)

            _isYearAnalise = True

            _isMemberbased = isMemberbased
            _isIpc = isIpc
            _startYear = startYear
            _endYear = endYear

            _user = user
            _dteType = dteType
            _svrTabId = svrTabId

            If _topClassFrm Is Nothing Or _topClassFrm.IsDisposed Then
                _topClassFrm = New FormTopClass
            End If


            'Allgemeine Einstellungen vornehmen
            If _topClassFrm.InvokeRequired Then
                _topClassFrm.Invoke(New ThreeParameterHandler(AddressOf PrepareForm), New Object() {memLst, _svrTabId, isIpc})
            Else
                PrepareForm(memLst, _svrTabId, isIpc)
            End If

            Dim t1 As New Threading.Thread(Sub() THREAD_StartPerYear(clsLst, isIpc))
            t1.Start()

        End Sub

        ''' <summary>
        ''' Runs on the form's thread. It resets the grid and the controls for a new load, so
        ''' calling it again after a level change does not leave old rows or columns behind.
        ''' </summary>
        Private Sub PrepareForm(ByVal memIds() As Long, ByVal svrTabId As Long, ByVal isIpc As Boolean) 'Form vorbereiten

            Dim header As String

            If isIpc Then
                header = "Top IPC"
            Else
                header = "Top CPC"
            End If

            ' Nothing means the list was not limited to members, and the form gets False with no
            ' ids; any array switches member mode on.
            If memIds Is Nothing Then
                _topClassFrm.SetParams(header, False, svrTabId, Nothing)
            Else
                _topClassFrm.SetParams(header, True, svrTabId, memIds)
            End If

            _topClassFrm.lstClass.Visible = False

            _topClassFrm.lblLoading.BackColor = Color.FromKnownColor(KnownColor.Control)
            _topClassFrm.lblLoading.LngId = 1126

            ' BuildColumns adds five columns on every load, so the columns must be cleared here or
            ' a reload would double them.
            _topClassFrm.lstClass.Rows.Clear()
            _topClassFrm.lstClass.Columns.Clear()

            ' The first call shows the form with Glob.Own as owner; later calls only restore a
            ' minimized window.
            If Not _topClassFrm.Visible Then
                _topClassFrm.Show(Glob.Own)
            Else
                _topClassFrm.WindowState = FormWindowState.Normal
            End If

            If Not isIpc Then

                _topClassFrm.chkUseLvl.Visible = False
                _topClassFrm.cmbIpcLvl.Visible = False

            End If

            _topClassFrm.cmdChange.Visible = True
            ' Apply takes no click until HideLoading, so no reload runs into the fill.
            _topClassFrm.cmdChange.Enabled = False

            ' CPC has no level selection, so the Apply button takes the height and vertical
            ' position of cmbTop to line up with it.
            If Not isIpc Then

                _topClassFrm.chkUseLvl.Visible = False
                _topClassFrm.cmbIpcLvl.Visible = False

                Dim s As Size = _topClassFrm.cmdChange.Size
                s.Height = _topClassFrm.cmbTop.Size.Height
                _topClassFrm.cmdChange.Size = s

                Dim p As Point = _topClassFrm.cmdChange.Location
                p.Y = _topClassFrm.cmbTop.Location.Y
                _topClassFrm.cmdChange.Location = p

            Else

                Dim pntCheckBox As Point = _topClassFrm.chkUseLvl.Location
                pntCheckBox.X = _topClassFrm.chkCummulated.Location.X
                _topClassFrm.chkUseLvl.Location = pntCheckBox

            End If

        End Sub 'PrepareForm

        ''' <summary>
        ''' Worker-thread body for the per-year case; any exception is reported instead of ending
        ''' the thread unhandled.
        ''' </summary>
        Private Sub THREAD_StartPerYear(ByVal clsLst As Dictionary(Of Long, ClassPerYearEty), ByVal isIpc As Boolean)

            _classPerYearLst = clsLst

            Try
                BuildClassLst(isIpc)
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Worker-thread body for the overall case; it stores the list, then shares BuildClassLst
        ''' with the per-year path.
        ''' </summary>
        Private Sub THREAD_Start(ByVal clsLst As List(Of ClassEty), ByVal isIpc As Boolean)


            _classLst = clsLst

            Try
                BuildClassLst(isIpc)
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Every step checks InvokeRequired, so it works from the worker thread and also when
        ''' called directly on the UI thread. Invoke blocks until each step is done, so the steps
        ''' keep their order: columns before rows, and the loading bar is hidden only after every
        ''' row is added.
        ''' </summary>
        Private Sub BuildClassLst(ByVal isIpc As Boolean)


            'Spalten hinzufügen

            If _topClassFrm.InvokeRequired Then
                _topClassFrm.Invoke(New OneParameterHandler(AddressOf BuildColumns), New Object() {isIpc})
            Else
                BuildColumns(isIpc)
            End If

            'BuildLoading
            If _topClassFrm.InvokeRequired Then
                _topClassFrm.Invoke(New NoParameterHandler(AddressOf BuildLoading))
            Else
                BuildLoading()
            End If

            'IPC-Liste erzeugen
            If _topClassFrm.InvokeRequired Then
                If isIpc Then
                    _topClassFrm.Invoke(New NoParameterHandler(AddressOf CreateIpcLst))
                Else
                    _topClassFrm.Invoke(New NoParameterHandler(AddressOf CreateCpcLst))
                End If
            Else
                If isIpc Then
                    CreateIpcLst()
                Else
                    CreateCpcLst()
                End If
            End If

            'LoadingInfo verbergen
            If _topClassFrm.InvokeRequired Then
                _topClassFrm.Invoke(New NoParameterHandler(AddressOf HideLoading))
            Else
                HideLoading()
            End If

        End Sub 'BuildClassLst

        ''' <summary>
        ''' Builds the five grid columns in a fixed order: check box, rank, code, text, count.
        ''' CreateIpcLst and CreateCpcLst add cells in the same order and refer to the code and text
        ''' columns by index 2 and 3.
        ''' </summary>
        Private Sub BuildColumns(ByVal isIpc As Boolean)

            Dim clmUse As New DataGridViewCheckBoxColumn
            clmUse.SortMode = DataGridViewColumnSortMode.Automatic
            clmUse.HeaderText = LocalisationDb.GetLng(2778)
            clmUse.Width = 75
            clmUse.Name = "clmUse"

            Dim clmRank As New DataGridViewTextBoxColumn
            clmRank.HeaderCell = New SipSortArrowColumnHeaderCell
            clmRank.Width = 55
            clmRank.SortMode = DataGridViewColumnSortMode.Automatic
            clmRank.HeaderText = LocalisationDb.GetLng(1021)
            clmRank.Name = "clmRank"

            Dim clmCode As New DataGridViewTextBoxColumn
            clmCode.HeaderCell = New SipSortArrowColumnHeaderCell
            clmCode.SortMode = DataGridViewColumnSortMode.Automatic

            If isIpc Then
                clmCode.HeaderText = "IPC"
            Else
                clmCode.HeaderText = "CPC"
            End If

            ' The code column gets the name clmClass, not the name of its variable.
            clmCode.Name = "clmClass"

            Dim clmTxt As New DataGridViewTextBoxColumn
            clmTxt.HeaderCell = New SipSortArrowColumnHeaderCell
            clmTxt.SortMode = DataGridViewColumnSortMode.Automatic
            clmTxt.HeaderText = LocalisationDb.GetLng(65)
            clmTxt.Name = "clmClassTxt"

            Dim clmCount As New DataGridViewTextBoxColumn
            clmCount.HeaderCell = New SipSortArrowColumnHeaderCell
            clmCount.Width = 60
            clmCount.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            clmCount.SortMode = DataGridViewColumnSortMode.Automatic
            clmCount.HeaderText = LocalisationDb.GetLng(1050)
            clmCount.Name = "clmCount"

            _topClassFrm.lstClass.Columns.Add(clmUse)
            _topClassFrm.lstClass.Columns.Add(clmRank)
            _topClassFrm.lstClass.Columns.Add(clmCode)
            _topClassFrm.lstClass.Columns.Add(clmTxt)
            _topClassFrm.lstClass.Columns.Add(clmCount)

        End Sub 'BuildColumns

        ''' <summary>
        ''' Sizes and centres the progress bar and the loading label from the current form size. For
        ''' a form 400 high and a bar 20 high, the bar's Y is (400 - 20) / 2 = 190, and the label
        ''' sits 20 pixels above the bar.
        ''' </summary>
        Private Sub BuildLoading()

            _topClassFrm.progressbar.Enabled = True
            _topClassFrm.progressbar.Visible = True

            _topClassFrm.lblLoading.Enabled = True
            _topClassFrm.lblLoading.Visible = True

            Dim prgSize As Size = _topClassFrm.progressbar.Size
            ' The bar starts at X = 20 and is 60 narrower than the form.
            prgSize.Width = _topClassFrm.Width - 60
            _topClassFrm.progressbar.Size = prgSize

            Dim pntLoading As New Point
            pntLoading.X = 20

            pntLoading.Y = (_topClassFrm.Height - prgSize.Height) / 2

            _topClassFrm.progressbar.ForeColor = Color.LightGray
            _topClassFrm.progressbar.Location = pntLoading
            ' Both percentages start at zero, because the row loops add to GrayPercent from zero
            ' up to about 100.
            _topClassFrm.progressbar.GrayPercent = 0
            _topClassFrm.progressbar.GreenPercent = 0


            pntLoading.X = (_topClassFrm.Width - _topClassFrm.lblLoading.Width) / 2
            pntLoading.Y = _topClassFrm.progressbar.Location.Y - _topClassFrm.lblLoading.Size.Height - 20
            _topClassFrm.lblLoading.Location = pntLoading

            ' Refresh paints the loading state at once, before the blocking row fill begins.
            _topClassFrm.Refresh()

        End Sub

        ''' <summary>
        ''' Runs on the form's thread through Invoke. It adds one row per class in the order of the
        ''' source collection, with rank = position + 1, the class name, a shortened class text and
        ''' its count. The grid is then sorted by rank, so the source order is the displayed order.
        ''' </summary>
        Private Sub CreateIpcLst()

            Dim ipc As New IPCSelect.Itf
            Dim ident As Integer = 0
            Dim strText As String = ""
            Dim pc As IPCItem
            Dim tempVal As Double = 0

            If _isYearAnalise Then

                ' Enumeration order of the dictionary values decides the ranks; the per-year count
                ' shown is the total over all years.
                For Each cls As ClassPerYearEty In _classPerYearLst.Values

                    Dim row As New SipViewRow
                    Dim chkCell As New DataGridViewCheckBoxCell

                    chkCell.Value = False
                    row.Cells.Add(chkCell)

                    Dim clmRank As New DataGridViewTextBoxCell
                    clmRank.Value = ident + 1
                    row.Cells.Add(clmRank)


                    Dim valueCell As New DataGridViewTextBoxCell
                    valueCell.Value = ipc.GetIPCName(CInt(cls.id))

                    row.Cells.Add(valueCell)

                    valueCell = New DataGridViewTextBoxCell

                    pc = ipc.GetItemById(CInt(cls.id))

                    If Not pc Is Nothing Then
                        strText = pc.Text
                    Else
                        strText = ""
                    End If
                    ' Cuts off the leading part of the text at the first space found from index 5,
                    ' or from index 3 if there is none. The kept part starts with that space. For
                    ' a text like "AB12 3/45 Widgets", the first space from index 5 is at 9, which
                    ' leaves " Widgets". If the text is shorter than the start index, IndexOf
                    ' throws, the empty Catch swallows it, and the text stays whole.
                    Try
                        If strText.IndexOf(" ", 5, StringComparison.CurrentCulture) <> -1 Then
                            strText = strText.Substring(strText.IndexOf(" ", 5, StringComparison.CurrentCulture), strText.Length - strText.IndexOf(" ", 5, StringComparison.CurrentCulture))
                        Else
                            If strText.IndexOf(" ", 3, StringComparison.CurrentCulture) <> -1 Then
                                strText = strText.Substring(strText.IndexOf(" ", 3, StringComparison.CurrentCulture), strText.Length - strText.IndexOf(" ", 3, StringComparison.CurrentCulture))
                            End If
                        End If
                    Catch
                    End Try

                    valueCell.Value = strText

                    row.Cells.Add(valueCell)


                    valueCell = New DataGridViewTextBoxCell
                    valueCell.Value = cls.GetAllYearsCummulated
                    row.Cells.Add(valueCell)
                    ' The key is the class id; the OK handler matches ticked rows back to the
                    ' collection through this key.
                    row.Key = CInt(cls.id)

                    _topClassFrm.lstClass.Rows.Add(row.Key, row)

                    ident += 1
                    ' Each row adds 100 / Count percent. With 4 classes the bar reaches 25, 50, 75
                    ' and 100. An empty collection never enters the loop, so no division by zero
                    ' happens.
                    tempVal += (100 / _classPerYearLst.Count)
                    _topClassFrm.progressbar.GrayPercent = tempVal
                    ' DoEvents lets the form repaint the progress bar during the long fill,
                    ' because this loop runs on the UI thread.
                    Application.DoEvents()

                Next

            Else

                ' Overall case: the same row layout, with the class id taken from IpcId and the
                ' count taken from Cnt.
                For Each cls As IxsaLix.Types.Analyse.ClassEty In _classLst

                    Dim row As New SipViewRow
                    Dim chkCell As New DataGridViewCheckBoxCell

                    chkCell.Value = False
                    row.Cells.Add(chkCell)

                    Dim clmRank As New DataGridViewTextBoxCell
                    clmRank.Value = ident + 1
                    row.Cells.Add(clmRank)


                    Dim valueCell As New DataGridViewTextBoxCell
                    valueCell.Value = ipc.GetIPCName(CInt(cls.IpcId))

                    row.Cells.Add(valueCell)

                    valueCell = New DataGridViewTextBoxCell

                    pc = ipc.GetItemById(CInt(cls.IpcId))

                    ' strText is declared outside the loop, so when no item is found it still
                    ' holds the text of the previous row.
                    If Not pc Is Nothing Then
                        strText = pc.Text
                    End If
                    Try
                        If strText.IndexOf(" ", 5, StringComparison.CurrentCulture) <> -1 Then
                            strText = strText.Substring(strText.IndexOf(" ", 5, StringComparison.CurrentCulture), strText.Length - strText.IndexOf(" ", 5, StringComparison.CurrentCulture))
                        Else
                            If strText.IndexOf(" ", 3, StringComparison.CurrentCulture) <> -1 Then
                                strText = strText.Substring(strText.IndexOf(" ", 3, StringComparison.CurrentCulture), strText.Length - strText.IndexOf(" ", 3, StringComparison.CurrentCulture))
                            End If
                        End If
                    Catch
                    End Try

                    valueCell.Value = strText

                    row.Cells.Add(valueCell)


                    valueCell = New DataGridViewTextBoxCell
                    valueCell.Value = cls.Cnt
                    row.Cells.Add(valueCell)
                    row.Key = CInt(cls.IpcId)

                    _topClassFrm.lstClass.Rows.Add(row.Key, row)

                    ident += 1
                    tempVal += (100 / _classLst.Count)
                    _topClassFrm.progressbar.GrayPercent = tempVal
                    Application.DoEvents()

                Next

            End If


            _topClassFrm.lstClass.Visible = True
            ' Sorting by rank puts the rows back into insertion order after they were added by
            ' key.
            _topClassFrm.lstClass.Sort(_topClassFrm.lstClass.Columns("clmRank"), System.ComponentModel.ListSortDirection.Ascending)
            ' Index 3 is the text column, which fills the remaining width, and index 2 is the code
            ' column, which keeps a fixed width.
            _topClassFrm.lstClass.Columns.Item(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            _topClassFrm.lstClass.Columns.Item(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        End Sub

        ''' <summary>
        ''' CPC variant of CreateIpcLst. It handles a class id of 0 separately and trims the text up
        ''' to its first letter.
        ''' </summary>
        Private Sub CreateCpcLst()

            Dim ipc As New IPCSelect.Itf
            Dim ident As Integer = 0
            Dim strText As String = ""
            Dim pc As IPCItem
            Dim tempVal As Double = 0

            If _isYearAnalise Then

                For Each cls As ClassPerYearEty In _classPerYearLst.Values

                    Dim row As New SipViewRow
                    Dim chkCell As New DataGridViewCheckBoxCell

                    chkCell.Value = False
                    row.Cells.Add(chkCell)

                    Dim clmRank As New DataGridViewTextBoxCell
                    clmRank.Value = ident + 1
                    row.Cells.Add(clmRank)


                    Dim valueCell As New DataGridViewTextBoxCell
                    ' Id 0 stands for patents without a CPC class; it gets the code "0" and a
                    ' fixed label in place of a lookup.
                    If cls.id <> 0 Then
                        valueCell.Value = ipc.GetIPCName(CInt(cls.id))
                    Else
                        valueCell.Value = "0"
                    End If


                    row.Cells.Add(valueCell)

                    valueCell = New DataGridViewTextBoxCell

                    If cls.id <> 0 Then


                        pc = ipc.GetItemById(CInt(cls.id))

                        If Not pc Is Nothing Then
                            strText = pc.Text
                        Else
                            strText = ""
                        End If
                        Try
                            If strText.IndexOf(" ", 5, StringComparison.CurrentCulture) <> -1 Then
                                strText = strText.Substring(strText.IndexOf(" ", 5, StringComparison.CurrentCulture), strText.Length - strText.IndexOf(" ", 5, StringComparison.CurrentCulture))
                            Else
                                If strText.IndexOf(" ", 3, StringComparison.CurrentCulture) <> -1 Then
                                    strText = strText.Substring(strText.IndexOf(" ", 3, StringComparison.CurrentCulture), strText.Length - strText.IndexOf(" ", 3, StringComparison.CurrentCulture))
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        ' After the space cut, skip everything up to the first letter: " Widgets"
                        ' becomes "Widgets". If there is no letter, index stays 0 and the text is
                        ' kept whole.
                        Dim charArr As Char() = strText.ToCharArray
                        Dim index As Integer = 0

                        For i As Integer = 0 To charArr.Length - 1

                            If Char.IsLetter(charArr(i)) Then
                                index = i
                                Exit For
                            End If

                        Next

                        strText = strText.Substring(index, strText.Length - index)

                        valueCell.Value = strText

                    Else

                        valueCell.Value = "Patents with no Cpc-Classification"

                    End If

                    row.Cells.Add(valueCell)


                    valueCell = New DataGridViewTextBoxCell
                    valueCell.Value = cls.GetAllYearsCummulated
                    row.Cells.Add(valueCell)
                    row.Key = CInt(cls.id)

                    _topClassFrm.lstClass.Rows.Add(row.Key, row)

                    ident += 1
                    ' Progress grows the same way as in CreateIpcLst: 100 / Count per row.
                    tempVal += (100 / _classPerYearLst.Count)
                    _topClassFrm.progressbar.GrayPercent = tempVal
                    Application.DoEvents()

                Next

            Else

                ' Overall CPC case: the same rules, with the id taken from IpcId and the count
                ' taken from Cnt.
                For Each cls As IxsaLix.Types.Analyse.ClassEty In _classLst

                    Dim row As New SipViewRow
                    Dim chkCell As New DataGridViewCheckBoxCell

                    chkCell.Value = False
                    row.Cells.Add(chkCell)

                    Dim clmRank As New DataGridViewTextBoxCell
                    clmRank.Value = ident + 1
                    row.Cells.Add(clmRank)


                    Dim valueCell As New DataGridViewTextBoxCell
                    ' The same handling for id 0 as in the per-year branch.
                    If cls.IpcId <> 0 Then
                        valueCell.Value = ipc.GetIPCName(CInt(cls.IpcId))
                    Else
                        valueCell.Value = "0"
                    End If

                    row.Cells.Add(valueCell)

                    valueCell = New DataGridViewTextBoxCell

                    If cls.IpcId <> 0 Then


                        pc = ipc.GetItemById(CInt(cls.IpcId))

                        If Not pc Is Nothing Then
                            strText = pc.Text
                        End If
                        Try
                            If strText.IndexOf(" ", 5, StringComparison.CurrentCulture) <> -1 Then
                                strText = strText.Substring(strText.IndexOf(" ", 5, StringComparison.CurrentCulture), strText.Length - strText.IndexOf(" ", 5, StringComparison.CurrentCulture))
                            Else
                                If strText.IndexOf(" ", 3, StringComparison.CurrentCulture) <> -1 Then
                                    strText = strText.Substring(strText.IndexOf(" ", 3, StringComparison.CurrentCulture), strText.Length - strText.IndexOf(" ", 3, StringComparison.CurrentCulture))
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        Dim charArr As Char() = strText.ToCharArray
                        Dim index As Integer = 0

                        For i As Integer = 0 To charArr.Length - 1

                            If Char.IsLetter(charArr(i)) Then
                                index = i
                                Exit For
                            End If

                        Next

                        strText = strText.Substring(index, strText.Length - index)

                        valueCell.Value = strText

                    Else

                        valueCell.Value = "Patents with no Cpc-Classification"

                    End If

                    row.Cells.Add(valueCell)


                    valueCell = New DataGridViewTextBoxCell
                    valueCell.Value = cls.Cnt
                    row.Cells.Add(valueCell)
                    row.Key = CInt(cls.IpcId)

                    _topClassFrm.lstClass.Rows.Add(row.Key, row)

                    ident += 1
                    tempVal += (100 / _classLst.Count)
                    _topClassFrm.progressbar.GrayPercent = tempVal
                    Application.DoEvents()

                Next

            End If


            ' The same final sorting and column sizing as at the end of CreateIpcLst.
            _topClassFrm.lstClass.Visible = True
            _topClassFrm.lstClass.Sort(_topClassFrm.lstClass.Columns("clmRank"), System.ComponentModel.ListSortDirection.Ascending)
            _topClassFrm.lstClass.Columns.Item(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            _topClassFrm.lstClass.Columns.Item(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        End Sub

        ''' <summary>
        ''' The last step of BuildClassLst; it also enables the Apply button again, which
        ''' PrepareForm disabled.
        ''' </summary>
        Private Sub HideLoading()

            _topClassFrm.progressbar.Visible = False
            _topClassFrm.lblLoading.Visible = False
            _topClassFrm.cmdChange.Enabled = True

        End Sub

#End Region 'Methodes

#Region "Events"

        ''' <summary>
        ''' The flags of the whole active collection are reset first, and then set for each ticked
        ''' row whose key matches an entity id. ident counts the ticked rows. With none ticked, an
        ''' error is shown and no chart is made; the flags stay cleared. Otherwise the whole
        ''' collection, with its flags set, goes to the chart creator.
        ''' </summary>
        Private Sub frmTopClass_Ok() Handles _topClassFrm.OkClicked

            Dim cummulated As Boolean
            Dim ident As Integer

            ' The cumulation option is only passed on in the per-year case.
            cummulated = _topClassFrm.chkCummulated.Checked
            ident = 0

            If _chartCrtr Is Nothing Then
                _chartCrtr = New ChartCreator
            End If

            If _isYearAnalise Then

                For Each cls As ClassPerYearEty In _classPerYearLst.Values

                    cls.use = False

                Next

                For Each ro As SipViewRow In _topClassFrm.lstClass.Rows

                    ' Cell 0 is the check box column created by BuildColumns.
                    If ro.Cells(0).Value = True Then

                        ident += 1

                        ' Each ticked row scans the whole collection, so every entity with a
                        ' matching id is flagged.
                        For Each cls As ClassPerYearEty In _classPerYearLst.Values

                            If cls.id = ro.Key Then
                                cls.use = True
                            End If
                        Next

                    End If
                Next

                If ident < 1 Then

                    Dim per As New IxsaLix.Forms.DialogBox
                    per.ShowError("Nothing selected")
                    Exit Sub

                End If


                _chartCrtr.CreateIpcClassesPerYearChart(_classPerYearLst, _isMemberbased, _isIpc, cummulated, _dteType, _svrTabId)

            Else    'General

                ' Overall branch: the same reset-then-mark steps on _classLst, matched through
                ' IpcId.
                For Each cls As ClassEty In _classLst

                    cls.Use = False

                Next

                For Each ro As SipViewRow In _topClassFrm.lstClass.Rows

                    If ro.Cells(0).Value = True Then

                        ident += 1

                        For Each cls As ClassEty In _classLst

                            If cls.IpcId = ro.Key Then
                                cls.Use = True
                            End If
                        Next

                    End If
                Next

                If ident < 1 Then

                    Dim per As New IxsaLix.Forms.DialogBox
                    per.ShowError("Nothing selected")
                    Exit Sub

                End If


                _chartCrtr.CreateIpcClassesChart(_classLst, _isMemberbased, _isIpc, _svrTabId)

            End If

        End Sub

        ''' <summary>
        ''' Raised by the form when the level or range changes without a member list. It asks the
        ''' server again using the stored settings and re-enters Start or StartPerYear with memLst
        ''' Nothing. That resets the form and rebuilds the grid on a new worker thread. On a server
        ''' failure an error is shown, and the grid keeps its current rows.
        ''' </summary>
        Private Sub IpcLvlChanged(ByVal ipcLvl As Short, ByVal svrTabId As Long, ByVal range As Long) Handles _topClassFrm.IpcLvlChanged

            If _isYearAnalise Then

                Dim clsNewLst As New Dictionary(Of Long, ClassPerYearEty)

                If _svrTopCls Is Nothing Then
                    _svrTopCls = New SipServerComm.SpecificClasses.Analyse.ServerTopClassification
                End If

                ' A False result means the request failed; clsNewLst is filled only through this
                ' call.
                If Not _svrTopCls.GetClassesPerYear(_svrTabId, _user.Id, _isIpc, _isMemberbased, ipcLvl,
                                    _startYear, _endYear, clsNewLst, _dteType, range, Nothing) Then

                    Dim per As New IxsaLix.Forms.DialogBox
                    per.ShowError("Server Error in Analyse")
                    Exit Sub

                End If

                ' Re-entry replaces _classPerYearLst on the worker thread, so the OK handler then
                ' reads the new classes.
                StartPerYear(_user, clsNewLst, _isMemberbased, _startYear, _endYear, _isIpc, _dteType, Nothing, _svrTabId)

            Else    'GENERAL

                Dim clsLst As New List(Of ClassEty)

                If _svrTopCls Is Nothing Then
                    _svrTopCls = New SipServerComm.SpecificClasses.Analyse.ServerTopClassification
                End If

                If Not _svrTopCls.GetClasses(_svrTabId, _user.Id, _isIpc, _isMemberbased, ipcLvl, clsLst, range, Nothing) Then

                    Dim per As New IxsaLix.Forms.DialogBox
                    per.ShowError("Server Error in Analyse")
                    Exit Sub

                End If

                ' Re-entry through Start sets _isYearAnalise to False again, which matches this
                ' branch.
                Start(_user, clsLst, _isMemberbased, _isIpc, Nothing, _svrTabId)

            End If

        End Sub

        ''' <summary>
        ''' Same as IpcLvlChanged, but the member list is sent to the server and passed on to Start
        ''' or StartPerYear, so the form stays in member-list mode.
        ''' </summary>
        Private Sub IpcLvlMemLstChanged(ByVal ipcLvl As Short, ByVal memLst() As Long, ByVal svrTabId As Long, ByVal range As Long) Handles _topClassFrm.IpcLvlChangedMemLst

            If _isYearAnalise Then

                Dim clsNewLst As New Dictionary(Of Long, ClassPerYearEty)

                If _svrTopCls Is Nothing Then
                    _svrTopCls = New SipServerComm.SpecificClasses.Analyse.ServerTopClassification
                End If

                If Not _svrTopCls.GetClassesPerYear(_svrTabId, _user.Id, _isIpc, _isMemberbased, ipcLvl,
                                    _startYear, _endYear, clsNewLst, _dteType, range, memLst) Then

                    Dim per As New IxsaLix.Forms.DialogBox
                    per.ShowError("Server Error in Analyse")
                    Exit Sub

                End If

                ' Passing memLst keeps the member list, where IpcLvlChanged passes Nothing.
                StartPerYear(_user, clsNewLst, _isMemberbased, _startYear, _endYear, _isIpc, _dteType, memLst, _svrTabId)

            Else    'GENERAL

                Dim clsLst As New List(Of ClassEty)

                If _svrTopCls Is Nothing Then
                    _svrTopCls = New SipServerComm.SpecificClasses.Analyse.ServerTopClassification
                End If

                If Not _svrTopCls.GetClasses(_svrTabId, _user.Id, _isIpc, _isMemberbased, ipcLvl, clsLst, range, memLst) Then

                    Dim per As New IxsaLix.Forms.DialogBox
                    per.ShowError("Server Error in Analyse")
                    Exit Sub

                End If

                ' Passing memLst here keeps member mode for the overall analysis.
                Start(_user, clsLst, _isMemberbased, _isIpc, memLst, _svrTabId)

            End If

        End Sub

#End Region

    End Class 'ClassificationAnalise
End Namespace
