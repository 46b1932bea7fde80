' Shows download documents as rows of a sortable list view, with page counts, a coloured status
' text, an optional image server status and an embedded progress bar while pages load. Each
' document gets a tGuiData attached under LGUISUBDATAID that links it to its row and bar.
' updateDocEntries and updateDocEntry create rows on demand and refresh them, and the remove
' methods take rows away. A Mutex, which the owning thread can re-enter, guards row creation,
' removal and bar attachment. Bar values that change inside BeginUpdate/EndUpdate are queued and
' applied by the shadowed EndUpdate once inUpdate is false.
Imports QualeVo.Download.Prepare
Imports QualeVo.Download
Imports QualeVo.Download.[Is]
Imports QualeVo.Download.[Is].Prepare
Imports QualeVo.Common
Imports System.Threading

Namespace GUI
    Friend Class DwnldListView : Inherits SipListViewExt

        ''' <summary>
        ''' Sub data key under which each document carries its tGuiData. Other ids, such as
        ''' IsPrepDownload.iGlobalId, hold other sub data on the same document.
        ''' </summary>
        Public Const LGUISUBDATAID As Integer = -1

        Public Const COL_DOCNO As String = "DOCNO"
        Public Const COL_KD As String = "KD"
        Public Const COL_PAGES As String = "PAGES"
        Public Const COL_ISSTATUS As String = "IS_STATUS"
        Public Const COL_PROGRESS As String = "PROGRESS"

        ''' <summary>
        ''' Bar scale: getLoadProgress is multiplied by 5 to reach it, so a progress of 100 fills
        ''' the bar and larger values are clamped to this maximum.
        ''' </summary>
        Private Const PRG_MAX As Integer = 500

        Private m_bImageServer As Boolean
        ''' <summary>
        ''' Documents whose bar value changed while inUpdate was true. A document may be queued
        ''' several times, and each dequeue re-reads its current progress.
        ''' </summary>
        Private m_oToRefresh As Queue = New Queue
        ''' <summary>
        ''' Guards adding and removing rows and bars. Created unowned, so the first WaitOne takes
        ''' it.
        ''' </summary>
        Private m_oListItemAddRem As Mutex = New Mutex(False)

        ''' <summary>
        ''' Per-document link to its row and to its progress bar. The bar is Nothing whenever no bar
        ''' is shown.
        ''' </summary>
        Public Class tGuiData
            Public oListItem As ListViewItem
            Public oProgress As ProgressBar
        End Class

        Public Sub New()
            m_bImageServer = DorviRenGlob.oFlags.isSet(IxsaLix.FLAGS.IMAGESERVER)
            addStaticColumn(COL_DOCNO, "DocNo", HorizontalAlignment.Left, 130)
            addStaticColumn(COL_KD, COL_KD, HorizontalAlignment.Center, 30)
            addStaticColumn(COL_PAGES, Language.getTxt(2056), HorizontalAlignment.Center, 80)
            ' The image server column exists only with this flag, and updateDocEntry writes it
            ' only under the same flag.
            If m_bImageServer Then
                addStaticColumn(COL_ISSTATUS, "ImageServer", HorizontalAlignment.Center, 80)
            End If
            addStaticColumn(COL_PROGRESS, Language.getTxt(2103), HorizontalAlignment.Center, 140)

            ' Rows sort by the progress column's tags, which getCurrentStatusPresentation derives
            ' from the load status.
            Clear()
            sizeLastColumnMax = True
            sortColumn = COL_PROGRESS
            headerSort = True
            autoSort = True
            sortByTags = True
        End Sub

        ''' <summary>
        ''' Removes the rows of the listed documents in one update. The tGuiData stays attached, so
        ''' a later updateDocEntry sees a row with no ListView and builds a new one.
        ''' </summary>
        Public Sub removeDocEntries(ByVal oDocLst As List(Of ILoadListItem))
            Dim oGuiData As tGuiData
            m_oListItemAddRem.WaitOne()
            BeginUpdate()
            For Each oDocEty As DownloadDocument In oDocLst
                oGuiData = oDocEty.getSubData(LGUISUBDATAID)
                If oGuiData IsNot Nothing Then
                    oGuiData.oListItem.Remove()
                End If
            Next
            EndUpdate()
            ' Embedded bars are repositioned after rows disappear.
            refreshVisibleEmbedded()
            m_oListItemAddRem.ReleaseMutex()
        End Sub

        ''' <summary>
        ''' Removes one row and drops its sub data, so the next updateDocEntry creates a fresh row.
        ''' The embedded refresh is left to the pending EndUpdate while inUpdate is true.
        ''' </summary>
        Public Sub removeDocEntry(ByVal oDocEty As DownloadDocument)
            Dim oGuiData As tGuiData
            m_oListItemAddRem.WaitOne()
            oGuiData = oDocEty.getSubData(LGUISUBDATAID)
            If oGuiData IsNot Nothing Then
                oGuiData.oListItem.Remove()
                If Not inUpdate Then
                    refreshVisibleEmbedded()
                End If
                oDocEty.dropSubData(LGUISUBDATAID)
            End If
            m_oListItemAddRem.ReleaseMutex()
        End Sub

        ''' <summary>
        ''' Batch counterpart of addDocEntry, called by updateDocEntries with the mutex held and
        ''' inside BeginUpdate. Rows become visible only at the final AddRange.
        ''' </summary>
        Private Sub addDocEntries(ByVal oDocLst As List(Of ILoadListItem))
            Dim i As Integer
            Dim j As Integer
            Dim oTools As New IsTools
            Dim oListItem As ListViewItem
            Dim oGuiData As tGuiData
            ' An empty list gives a zero-length array, and AddRange then adds nothing.
            Dim aList(oDocLst.Count - 1) As ListViewItem
            For Each oDocEty As DownloadDocument In oDocLst
                oListItem = New ListViewItem

                ' A new item already has one subitem, so Count-1 blanks are added and every column
                ' gets a cell; with 5 columns, 4 are added.
                For j = 2 To Me.Columns.Count
                    oListItem.SubItems.Add("")
                Next

                oListItem.Tag = oDocEty.getUniqueKey
                ' The visible text is cc followed by the docno extended to 15 with spaces, while
                ' the sort tag is the unique key.
                setCellData(oListItem, COL_DOCNO, oDocEty.cc + oTools.ExtendString(oDocEty.docno, 15, " ", False), oDocEty.getUniqueKey)
                setCellData(oListItem, COL_KD, oDocEty.kd, oTools.ExtendString(oDocEty.kd, 2, "0", True))
                oGuiData = New tGuiData
                ' Attached before the row is shown, so a concurrent getSubData never sees a
                ' document without its tGuiData.
                oDocEty.attachSubData(oGuiData, LGUISUBDATAID)
                oGuiData.oListItem = oListItem
                oGuiData.oProgress = Nothing
                aList(i) = oListItem
                i += 1
            Next

            Me.Items.AddRange(aList)
        End Sub

        ''' <summary>
        ''' Adds a single row to the view immediately and returns its tGuiData; updateDocEntry calls
        ''' it with the mutex held.
        ''' </summary>
        Private Function addDocEntry(ByVal oDocEty As DownloadDocument) As tGuiData
            Dim j As Integer
            Dim oTools As New IsTools
            Dim oListItem As ListViewItem
            Dim oGuiData As tGuiData
            Dim sKey As String = oDocEty.getUniqueKey
            oListItem = Me.Items.Add("")
            oListItem.Tag = sKey

            For j = 2 To Me.Columns.Count
                oListItem.SubItems.Add("")
            Next

            setCellData(oListItem, COL_DOCNO, oDocEty.cc + oTools.ExtendString(oDocEty.docno, 15, " ", False), sKey)
            setCellData(oListItem, COL_KD, oDocEty.kd, oTools.ExtendString(oDocEty.kd, 2, "0", True))

            oGuiData = New tGuiData
            oDocEty.attachSubData(oGuiData, LGUISUBDATAID)
            oGuiData.oListItem = oListItem
            oGuiData.oProgress = Nothing
            addDocEntry = oGuiData
        End Function

        ''' <summary>
        ''' Adds rows for documents that have none in a single batch, then refreshes every listed
        ''' document.
        ''' </summary>
        Public Sub updateDocEntries(ByVal oDocLst As List(Of ILoadListItem))
            Dim oDocLstAdd As List(Of ILoadListItem) = New List(Of ILoadListItem)
            m_oListItemAddRem.WaitOne()
            BeginUpdate()
            For Each oDocEty As DownloadDocument In oDocLst
                If oDocEty.getSubData(LGUISUBDATAID) Is Nothing Then
                    oDocLstAdd.Add(oDocEty)
                End If
            Next
            addDocEntries(oDocLstAdd)
            ' Released before the per-document loop because updateDocEntry takes the mutex itself.
            m_oListItemAddRem.ReleaseMutex()
            ' These run between BeginUpdate and EndUpdate, so changed bar values are queued and
            ' applied by EndUpdate below.
            For Each oDocEty As DownloadDocument In oDocLst
                updateDocEntry(oDocEty)
            Next
            EndUpdate()
        End Sub

        ''' <summary>
        ''' Ensures the document has a live row, then fills the pages, status, colour, bar and image
        ''' server cells.
        ''' </summary>
        Public Sub updateDocEntry(ByRef oDocEty As DownloadDocument)

            Dim oGuiData As tGuiData
            Dim bShow As Boolean
            Dim sText As String
            Dim oColor As Color
            Dim sExtendCaches As String

            m_oListItemAddRem.WaitOne()

            oGuiData = oDocEty.getSubData(LGUISUBDATAID)

            If oGuiData IsNot Nothing Then
                ' A row whose ListView is Nothing was removed, for example by removeDocEntries, so
                ' its sub data is dropped and a new row is built.
                If oGuiData.oListItem.ListView Is Nothing Then
                    oDocEty.dropSubData(LGUISUBDATAID)
                    oGuiData = Nothing
                End If
            End If

            If oGuiData Is Nothing Then
                oGuiData = addDocEntry(oDocEty)
            End If

            m_oListItemAddRem.ReleaseMutex()

            sText = ""
            sExtendCaches = ""

            Dim oTs As New IsTools

            ' With no page maximum the cell shows "-". Otherwise, with pgDoneCount 3 and pgMax 10,
            ' it shows "3/10" and the sort tag is "10" extended to 6 with "0".
            If oDocEty.pgMax = 0 Then
                sText = "-"
                sExtendCaches = oTs.ExtendString("", 6, "9", False)
            Else
                sText = oDocEty.pgDoneCount.ToString + "/" + oDocEty.pgMax.ToString
                sExtendCaches = oTs.ExtendString(oDocEty.pgMax.ToString, 6, "0", False)
            End If

            setCellData(oGuiData.oListItem, COL_PAGES, sText, sExtendCaches)
            bShow = False
            oColor = Color.Black
            sText = ""
            ' Overwrites sExtendCaches with the status sort tag, which setDownloadStatus stores in
            ' the progress column.
            getCurrentStatusPresentation(oDocEty, sText, sExtendCaches, oColor, bShow)

            ' Skips the assignment when the colour already matches.
            If oGuiData.oListItem.ForeColor <> oColor Then oGuiData.oListItem.ForeColor = oColor

            setDownloadStatus(oDocEty, sText, sExtendCaches, bShow)

            If m_bImageServer Then
                Dim oGuiDataIS As Download.[Is].IsLoadItem = Nothing
                ' The prepare-stage item is looked up first and the download-stage item second;
                ' with neither attached, the cell keeps its previous text.
                oGuiDataIS = oDocEty.getSubData(IsPrepDownload.iGlobalId)
                If oGuiDataIS Is Nothing Then
                    oGuiDataIS = oDocEty.getSubData(Download.[Is].IsDownload.iGlobalId)
                End If
                If oGuiDataIS IsNot Nothing Then
                    setCellData(oGuiData.oListItem, COL_ISSTATUS, oGuiDataIS.getIsStatusText, "#UNSET#")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sort tag per status. The first set flag in this order wins, and "-1" marks loading and
        ''' is refined later by getCurrentStatusPresentation.
        ''' </summary>
        Public Function getTagForDoc(ByVal oDocEty As DownloadDocument) As String
            If oDocEty.isSetStat(IsDefs.eLdStat.DONE_SUCCESS) Then
                Return "8"
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.DONE_SUCCESS_LOAD) Then
                Return "4"
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.DONE_CANCELED) Then
                Return "6"
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.DONE_FAILED) Then
                Return "7"
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.DONE_PAUSED) Then
                Return "5"
            ElseIf oDocEty.isPartlySetStat(IsDefs.eLdStat.LOADING_ANY) Then
                Return "-1"
            Else
                Return "3"
            End If
        End Function

        ''' <summary>
        ''' Reverses getTagForDoc for the fixed tags; "-1", "1", "2" and any unknown tag all give
        ''' LOADING_ANY.
        ''' </summary>
        Public Function getTypForTag(ByVal sTag As String) As IsDefs.eLdStat
            Select Case sTag
                Case "8"
                    Return IsDefs.eLdStat.DONE_SUCCESS
                Case "4"
                    Return IsDefs.eLdStat.DONE_SUCCESS_LOAD
                Case "6"
                    Return IsDefs.eLdStat.DONE_CANCELED

                Case "7"
                    Return IsDefs.eLdStat.DONE_FAILED

                Case "5"
                    Return IsDefs.eLdStat.DONE_PAUSED

                Case "3"
                    Return IsDefs.eLdStat.UNHANDLED
                Case Else
                    Return IsDefs.eLdStat.LOADING_ANY
            End Select
        End Function

        Private Sub getCurrentStatusPresentation(ByVal oDocEty As DownloadDocument, ByRef sText As String, ByRef sTag As String, ByRef oColor As Color, ByRef bInLoad As Boolean)
            oColor = Color.Black
            sText = ""
            ' Immediately replaced by getTagForDoc below.
            sTag = "-1"
            bInLoad = False
            sTag = getTagForDoc(oDocEty)
            If oDocEty.isSetStat(IsDefs.eLdStat.DONE_SUCCESS) Then
                oColor = Color.DarkGreen
                sText = Language.getTxt(2099)
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.DONE_SUCCESS_LOAD) Then
                oColor = Color.Green
                sText = Language.getTxt(2100)
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.DONE_CANCELED) Then
                oColor = Color.Red
                sText = Language.getTxt(2081)
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.DONE_FAILED) Then
                oColor = Color.OrangeRed
                sText = Language.getTxt(2080)
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.DONE_PAUSED) Then
                sText = Language.getTxt(2101)
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.LOADING_OPS) Then
                oColor = Color.Blue
                sText = Language.getTxt(2068)
                bInLoad = True
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.LOADING_DE) Then
                oColor = Color.Blue
                sText = Language.getTxt(2069)
                bInLoad = True
            ElseIf oDocEty.isSetStat(IsDefs.eLdStat.LOADING_IS) Then
                oColor = Color.Blue
                sText = Language.getTxt(2070)
                bInLoad = True
            Else
                sText = Language.getTxt(2102)
            End If
            ' Non-empty details replace the status text, but the colour and tag stay as chosen.
            If oDocEty.details.Length > 0 Then
                sText = oDocEty.details
            End If

            ' No bar is shown until at least one page is done and a maximum is known.
            If oDocEty.pgMax = 0 Or oDocEty.pgDoneCount = 0 Then
                bInLoad = False
            End If

            ' Loading rows are split so that rows with a bar get "1" and the others get "2".
            If sTag = "-1" Then
                If bInLoad Then
                    sTag = "1"
                Else
                    sTag = "2"
                End If
            End If

        End Sub

        ''' <summary>
        ''' Relies on the tGuiData already attached by updateDocEntry. Without bShow the bar is
        ''' removed and text is shown; with bShow a bar is created if missing and its value is
        ''' updated.
        ''' </summary>
        Private Sub setDownloadStatus(ByRef oDocEty As DownloadDocument, ByVal sText As String, ByVal sTag As String, ByVal bShow As Boolean)
            Dim oGuiData As tGuiData
            oGuiData = oDocEty.getSubData(LGUISUBDATAID)
            If Not bShow Then
                m_oListItemAddRem.WaitOne()
                If oGuiData.oProgress IsNot Nothing Then
                    removeEmbeddedControl(oGuiData.oProgress)
                    oGuiData.oProgress = Nothing
                End If
                m_oListItemAddRem.ReleaseMutex()

                setCellData(oGuiData.oListItem, COL_PROGRESS, sText, sTag)
            Else
                m_oListItemAddRem.WaitOne()

                If oGuiData.oProgress Is Nothing Then
                    ' The text is cleared so that only the bar is visible, while the tag keeps the
                    ' row sortable.
                    setCellData(oGuiData.oListItem, COL_PROGRESS, "", sTag)

                    oGuiData.oProgress = New ProgressBar
                    oGuiData.oProgress.Style = ProgressBarStyle.Continuous
                    oGuiData.oProgress.Maximum = PRG_MAX
                    oGuiData.oProgress.Height = 12
                    addEmbeddedControl(oGuiData.oListItem, COL_PROGRESS, oGuiData.oProgress, tHorizontalDock.FILL, tVerticalDock.MIDDLE)
                End If

                ' For example, a getLoadProgress of 42.3 gives CInt(211.5), which is 212 because
                ' CInt rounds halves to even.
                Dim i As Integer = CInt(oDocEty.getLoadProgress * 5)

                If oGuiData.oProgress.Value <> i Then
                    ' While inUpdate is true, the value is not set here; the document is queued
                    ' for EndUpdate.
                    If inUpdate Then
                        m_oToRefresh.Enqueue(oDocEty)
                    Else
                        oGuiData.oProgress.Value = Math.Min(oGuiData.oProgress.Maximum, i)
                    End If
                End If

                m_oListItemAddRem.ReleaseMutex()
            End If

        End Sub

        ''' <summary>
        ''' Shadows the base EndUpdate so that queued bar values are applied once inUpdate becomes
        ''' false.
        ''' </summary>
        Public Shadows Sub EndUpdate()
            MyBase.EndUpdate()
            If Not inUpdate Then
                refreshProgressbarValues()
            End If
        End Sub

        ''' <summary>
        ''' Drains the queue, skipping documents whose row or bar is gone. An
        ''' InvalidOperationException ends the drain quietly, and entries still queued wait for the
        ''' next EndUpdate.
        ''' </summary>
        Private Sub refreshProgressbarValues()
            Dim oGuiData As tGuiData
            Try
                While (m_oToRefresh.Count > 0)
                    With CType(m_oToRefresh.Dequeue, DownloadDocument)
                        oGuiData = .getSubData(LGUISUBDATAID)
                        If oGuiData IsNot Nothing AndAlso oGuiData.oProgress IsNot Nothing Then
                            oGuiData.oProgress.Value = Math.Min(PRG_MAX, CInt(.getLoadProgress * 5))
                        End If
                    End With
                End While
            Catch ex As System.InvalidOperationException
            End Try

        End Sub

    End Class
End Namespace
