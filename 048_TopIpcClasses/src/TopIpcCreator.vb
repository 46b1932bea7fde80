' Builds and fills a grid of top classification entries for one server table, fetching the data on
' a worker thread. CreateTopIpcList prepares the form on its UI thread, then starts THREAD_Start,
' which asks the server for the classes and passes them to BuildIpcLst. BuildIpcLst shows the
' loading state, fills the rows through BuildTopIpc and then hides the loading controls. The
' form's events either go back out through AddToSearch or restart the whole cycle with a new
' level.
Imports SipServerComm
Imports System.Threading
Imports SipServerComm.clsDatabaseAccess
Imports System.Windows.Forms
Imports System.Drawing
Imports IxsaLix.Types
Imports IxsaLix.Controls
Imports IxsaLix.Diagnostics
Public Class TopIpcCreator : Inherits ClassificationCreator

  Private WithEvents _topIpcFrm As FormTopIpc


  Public Sub New(ByVal inType As ClassType)
    _topIpcFrm = New FormTopIpc("Top IPC", True)
    Me.Type = inType

  End Sub

  ''' <summary>
  ''' The form is prepared before the thread starts, so loading never begins on an unprepared form;
  ''' refresh is passed only to PrepareForm.
  ''' </summary>
  Public Sub CreateTopIpcList(ByVal svrTabId As Long, ByVal range As Long, Optional ByVal memIds As Long() = Nothing, Optional ByVal refresh As Boolean = False, Optional ByVal ipcLvl As Int16 = 0)

    Dim thTop As New Thread(Sub() THREAD_Start(svrTabId, range, memIds, ipcLvl))

    If _topIpcFrm.InvokeRequired = True Then
      _topIpcFrm.Invoke(New DelegatePrepareForm(AddressOf PrepareForm), _topIpcFrm, memIds, svrTabId, refresh)
    Else
      PrepareForm(_topIpcFrm, memIds, svrTabId, refresh)
    End If
    thTop.Start()

  End Sub

  Private Sub THREAD_Start(ByVal svrTabId As Long, ByVal range As Long, ByVal memIds As Long(), ByVal ipcLvl As Int16)
    Dim ipcLst As New List(Of Analyse.ClassEty)

    Try
      ' The current user's Id is sent with the request. On a False result an error dialog is shown
      ' and the list is left unbuilt.
      If SvrTopClassification.GetClasses(svrTabId, CType(GlobModule.Glob.User, KeyNameType).Id, True, True, ipcLvl, ipcLst, range, memIds) = False Then
        Dim frmDlg As New IxsaLix.Forms.DialogBox
        frmDlg.ShowError("Server Error in Analyse")
        Exit Sub
      End If

      BuildIpcLst(ipcLst)
    Catch ex2 As Exception
      ErrorReporting.ReportError(ex2)

    End Try

  End Sub

  ''' <summary>
  ''' BuildColumns and BuildClassList are called on the calling thread, while BuildLoading,
  ''' BuildTopIpc and HideLoading are marshalled to the form's thread when needed.
  ''' </summary>
  Private Sub BuildIpcLst(ByVal ipcLst As List(Of Analyse.ClassEty))

    BuildColumns(_topIpcFrm)

    If _topIpcFrm.InvokeRequired = True Then
      _topIpcFrm.Invoke(New DelegateBuildLoading(AddressOf BuildLoading), _topIpcFrm)
    Else
      BuildLoading(_topIpcFrm)
    End If

    BuildClassList(ipcLst, _topIpcFrm)

    If _topIpcFrm.InvokeRequired = True Then
      _topIpcFrm.Invoke(New DelegateBuildTopIpc(AddressOf BuildTopIpc), ipcLst)
    Else
      BuildTopIpc(ipcLst)
    End If

    If _topIpcFrm.InvokeRequired = True Then
      _topIpcFrm.Invoke(New DelegateHideLoading(AddressOf HideLoading))
    Else
      HideLoading()
    End If
  End Sub

  Private Sub BuildTopIpc(ByVal ipcLst As List(Of Analyse.ClassEty))
    Dim ipcText As String
    ' The progress bar starts at 50 and gains 50/Count for each row, so it ends at 100. With 4
    ' rows it reads 62, 75, 87 and 100.
    Dim percentPerResult As Double = 50
    Dim textCell As DataGridViewTextBoxCell
    Dim progressCell As SipProgressCellSimple
    For i As Integer = 0 To ipcLst.Count - 1

      Dim row As New SipViewRow


      'Num
      textCell = New DataGridViewTextBoxCell
      textCell.Value = i + 1
      row.Cells.Add(textCell)

      'Number
      textCell = New DataGridViewTextBoxCell
      textCell.Value = ipcLst(i).IpcName
      row.Cells.Add(textCell)

      'Text
      textCell = New DataGridViewTextBoxCell

      ipcText = ipcLst(i).IpcText
      Try
        ' Keeps the text from the first space found at or after index 5, or else at or after index
        ' 3, including that space. If the text is shorter than the start index, IndexOf throws;
        ' the error is reported and the text stays unchanged.
        If ipcText.IndexOf(" ", 5, StringComparison.CurrentCulture) <> -1 Then
          ipcText = ipcText.Substring(ipcText.IndexOf(" ", 5, StringComparison.CurrentCulture), ipcText.Length - ipcText.IndexOf(" ", 5, StringComparison.CurrentCulture))
        ElseIf ipcText.IndexOf(" ", 3, StringComparison.CurrentCulture) <> -1 Then
          ipcText = ipcText.Substring(ipcText.IndexOf(" ", 3, StringComparison.CurrentCulture), ipcText.Length - ipcText.IndexOf(" ", 3, StringComparison.CurrentCulture))

        End If
      Catch ex As Exception
        ErrorReporting.ReportError(ex)
      End Try


      textCell.Value = ipcText
      row.Cells.Add(textCell)

      'Count 
      textCell = New DataGridViewTextBoxCell
      textCell.Value = ipcLst(i).Cnt
      row.Cells.Add(textCell)

      'Result
      progressCell = New SipProgressCellSimple

      ' This works out Cnt*100/MaxVal in two steps: Cnt 25 and MaxVal 200 give 12.5, shown as
      ' "12.50".
      Dim perc As Double = ipcLst(i).MaxVal / 100
      perc = ipcLst(i).Cnt / perc
      perc = Math.Round(perc, 2)
      Dim percStr As String

      ' Values below 10 get two leading spaces so the labels line up with two-digit percentages.
      If perc < 10 Then
        percStr = "  " & Format(perc, "n")
      Else
        percStr = Format(perc, "n")
      End If

      Dim maxValStr As String

      ' MaxVal is padded by its digit count, two fewer spaces for each extra digit, so labels up
      ' to six digits stay aligned.
      If ipcLst(i).MaxVal < 10 Then
        maxValStr = "          " & ipcLst(i).MaxVal
      ElseIf ipcLst(i).MaxVal < 100 Then
        maxValStr = "        " & ipcLst(i).MaxVal
      ElseIf ipcLst(i).MaxVal < 1000 Then
        maxValStr = "      " & ipcLst(i).MaxVal
      ElseIf ipcLst(i).MaxVal < 10000 Then
        maxValStr = "    " & ipcLst(i).MaxVal
      ElseIf ipcLst(i).MaxVal < 100000 Then
        maxValStr = "  " & ipcLst(i).MaxVal
      Else
        maxValStr = ipcLst(i).MaxVal.ToString
      End If

      progressCell.ToolTipText = maxValStr & " (" & percStr & "%)"
      progressCell.Text = maxValStr & " (" & percStr & "%)"

      row.Cells.Add(progressCell)

      row.Key = CType(ipcLst(i).IpcId, Int32)
      _topIpcFrm.lstTopIpc.Rows.Add(row.Key, row)

      percentPerResult += (50 / ipcLst.Count)
      _topIpcFrm.progressbar.GrayPercent = CType(percentPerResult, Integer)
      ' The loop runs on the UI thread, so DoEvents lets the progress bar repaint between rows.
      Application.DoEvents()


    Next
    _topIpcFrm.lstTopIpc.Visible = True
    _topIpcFrm.lstTopIpc.Sort(_topIpcFrm.lstTopIpc.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)

    ' After the sort, row order no longer matches ipcLst. Cell 0 still holds the original 1-based
    ' position, which maps each row back to its entry. The cell value becomes the unrounded
    ' percentage, while Text keeps the formatted label.
    For Each row As SipViewRow In _topIpcFrm.lstTopIpc.Rows
      Dim idx As Integer = CInt(row.Cells(0).Value) - 1
      Dim perc As Double = ipcLst(idx).MaxVal / 100
      perc = ipcLst(idx).Cnt / perc
      row.Cells(4).Value = perc
    Next
    _topIpcFrm.lstTopIpc.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

  End Sub

  Private Sub HideLoading()
    _topIpcFrm.progressbar.Visible = False
    _topIpcFrm.lblLoading.Visible = False
  End Sub

  ''' <summary>
  ''' Reflects the form's own Visible flag.
  ''' </summary>
  Public ReadOnly Property IsVisible() As Boolean
    Get

      If _topIpcFrm.Visible = False Then
        Return False
      Else
        Return True
      End If
    End Get
  End Property


#Region "Events"
  Public Event AddToSearch(ByVal ipcLst() As Long, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean)

  ''' <summary>
  ''' Passes the form's addToSearch arguments on unchanged to this class's listeners.
  ''' </summary>
  Private Sub AddToInavSearch(ByVal ipcLst() As Long, ByVal eclaChk As Boolean, ByVal cpcChk As Boolean, ByVal icoChk As Boolean, ByVal ipcChk As Boolean, ByVal smrtChk As Boolean) Handles _topIpcFrm.addToSearch
    RaiseEvent AddToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
  End Sub

  Private Sub IpcLvlChanged(ByVal ipcLvl As Int16, ByVal svrTabId As Long, ByVal range As Long) Handles _topIpcFrm.ipcLvlChanged
    ' A level change reloads the list with refresh set and no member ids. The member-list variant
    ' below passes its ids through instead.
    CreateTopIpcList(svrTabId, range, , True, ipcLvl)
  End Sub

  Private Sub IpcLvlChangedMemlst(ByVal ipcLvl As Int16, ByVal memLst() As Long, ByVal svrTabId As Long, ByVal range As Long) Handles _topIpcFrm.ipcLvlChangedMemLst
    CreateTopIpcList(svrTabId, range, memLst, True, ipcLvl)
  End Sub
#End Region
#Region "Delegates"

  ''' <summary>
  ''' These signatures must match their target methods, so that Invoke can call them on the form's
  ''' thread.
  ''' </summary>
  Private Delegate Sub DelegatePrepareForm(ByVal frm As FormTopIpc, ByVal memIds() As Long, ByVal svrTabId As Long, ByVal refresh As Boolean)

  Private Delegate Sub DelegateBuildLoading(ByVal frm As FormTopIpc)

  Private Delegate Sub DelegateBuildTopIpc(ByVal ipcLst As List(Of Analyse.ClassEty))

  Private Delegate Sub DelegateHideLoading()
#End Region


End Class
