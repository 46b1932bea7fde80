' Builds a "Top CPC" ranking grid in a FormTopIpc that is created once and reused for every build.
' CreateTopCpcList prepares the form on its UI thread and then starts a new thread. That thread
' fetches class counts from SvrTopClassification.GetClasses for the server table, the current user
' and optional member ids. BuildCpcLst then sets up the columns, the loading view, the class list
' and the rows, and hides the loading view. Steps that touch the form go through Invoke when
' called off the UI thread. Level changes on the form rerun CreateTopCpcList as a refresh at the
' chosen level, and the form's addToSearch is forwarded.
Imports System
Imports SipServerComm

Public Class TopCpcCreator
    Inherits ClassificationCreator

    Private WithEvents _topCpcFrm As FormTopIpc

    Public Event AddToSearch(ipcLst() As Int64, eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcChk As Boolean, smrtChk As Boolean)

    ''' <summary>
    ''' These signatures match the methods passed to Invoke, so those methods can run on the form's
    ''' thread.
    ''' </summary>
    Private Delegate Sub DelegateBuildColumns(ipcFrm As FormTopIpc)
    Private Delegate Sub DelegateBuildLoading(frm As FormTopIpc)
    Private Delegate Sub DelegateBuildTopIpc(ipcLst As List(Of IxsaLix.Types.Analyse.ClassEty))
    Private Delegate Sub DelegateHideLoading()
    Private Delegate Sub DelegatePrepareForm(frm As FormTopIpc, memIds() As Long, svrTabId As Long, refresh As Boolean)

#Region "Create List of Top-Ipc"

    Public Sub New(inType As ClassType)
        _topCpcFrm = New FormTopIpc("Top CPC", False)
        Me.Type = inType
    End Sub

    Public Sub CreateTopCpcList(svrTabId As Long, range As Long, Optional memIds() As Long = Nothing, Optional refresh As Boolean = False, Optional cpcLvl As Int16 = 0)

        ' PrepareForm finishes before the worker thread starts, so the form is ready before any
        ' rows arrive.
        If _topCpcFrm.InvokeRequired Then
            _topCpcFrm.Invoke(New DelegatePrepareForm(AddressOf PrepareForm), _topCpcFrm, memIds, svrTabId, refresh)
        Else
            PrepareForm(_topCpcFrm, memIds, svrTabId, refresh)
        End If
        ' Each call starts its own thread, and the caller returns while the fetch and build
        ' continue.
        Dim thrdStart As New Threading.ThreadStart(Sub() THREAD_Start(svrTabId, range, memIds, cpcLvl))
        Dim thrd As New Threading.Thread(thrdStart)
        thrd.Start()

    End Sub


    Private Sub THREAD_Start(svrTabId As Long, range As Long, memIds() As Long, cpcLvl As Int16)

        Try
            Dim lst As New List(Of IxsaLix.Types.Analyse.ClassEty)
            ' GetClasses fills lst. If it returns False, an error dialog is shown and every build
            ' step, including HideLoading, is skipped.
            If SvrTopClassification.GetClasses(svrTabId, Glob.User.Id, False, True, cpcLvl, lst, range, memIds) = False Then
                Dim dlg As New IxsaLix.Forms.DialogBox
                dlg.ShowError("Server Error in Analyse")
                Return
            End If

            Call BuildCpcLst(lst)

        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

    End Sub

    Private Sub BuildCpcLst(cpcLst As List(Of IxsaLix.Types.Analyse.ClassEty))

        BuildColumns(_topCpcFrm)
        If _topCpcFrm.InvokeRequired = True Then
            _topCpcFrm.Invoke(New DelegateBuildLoading(AddressOf BuildLoading), _topCpcFrm)
        Else
            BuildLoading(_topCpcFrm)
        End If

        Call BuildClassList(cpcLst, _topCpcFrm)

        If _topCpcFrm.InvokeRequired = True Then
            _topCpcFrm.Invoke(New DelegateBuildTopIpc(AddressOf BuildTopIpc), cpcLst)
        Else
            BuildTopIpc(cpcLst)
        End If

        If _topCpcFrm.InvokeRequired = True Then
            _topCpcFrm.Invoke(New DelegateHideLoading(AddressOf HideLoading))
        Else
            HideLoading()
        End If

    End Sub


    Private Sub BuildTopIpc(ipcLst As List(Of IxsaLix.Types.Analyse.ClassEty))

        ' Row progress covers 50 to 100. With 4 rows the value becomes 62.5, 75, 87.5 and 100, and
        ' CInt turns these into 62, 75, 88 and 100 because it rounds halves to even.
        Dim progressValue As Double = 50
        Dim spcCount As Integer

        For i As Integer = 0 To ipcLst.Count - 1

            Dim viewRow As New IxsaLix.Controls.SipViewRow

            Dim textCell As New DataGridViewTextBoxCell
            ' The first column is the 1-based rank in the order the server returned.
            textCell.Value = i + 1
            viewRow.Cells.Add(textCell)
            textCell = New DataGridViewTextBoxCell
            ' IpcId 0 marks the group of patents without a classification. It is shown with the
            ' name "0" and a fixed text.
            If ipcLst(i).IpcId <> 0 Then
                textCell.Value = ipcLst(i).IpcName
            Else
                textCell.Value = "0"
            End If
            viewRow.Cells.Add(textCell)

            textCell = New DataGridViewTextBoxCell
            If ipcLst(i).IpcId <> 0 Then

                Dim txt As String = ipcLst(i).IpcText

                Try
                    ' Cuts off the leading key by starting at the first space found from index 5
                    ' onward, or else from index 3. For "A01B 1/00 Hand tools" the cut starts at
                    ' index 9. Text shorter than the start index makes IndexOf throw, which is
                    ' reported, and the text is kept unchanged.
                    If txt.IndexOf(" ", 5) <> -1 Then
                        txt = txt.Substring(txt.IndexOf(" ", 5), txt.Length - txt.IndexOf(" ", 5))
                    ElseIf txt.IndexOf(" ", 3) <> -1 Then
                        txt = txt.Substring(txt.IndexOf(" ", 3), txt.Length - txt.IndexOf(" ", 3))
                    End If
                Catch ex As Exception
                    IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
                End Try


                Dim chrArr() As Char = txt.ToCharArray
                spcCount = 0
                ' spcCount ends at the index of the first letter, so " Hand tools" becomes "Hand
                ' tools". If there is no letter, it stays 0 and the whole text is kept.
                For iChr As Integer = 0 To chrArr.Length - 1
                    If Char.IsLetter(chrArr(iChr)) = True Then
                        spcCount = iChr
                        Exit For
                    End If
                Next

                txt = txt.Substring(spcCount, txt.Length - spcCount)

                textCell.Value = txt
            Else
                textCell.Value = "Patents with no Cpc-Classification"
            End If
            viewRow.Cells.Add(textCell)

            textCell = New DataGridViewTextBoxCell
            textCell.Value = ipcLst(i).Cnt
            viewRow.Cells.Add(textCell)


            Dim prgBox As New IxsaLix.Controls.SipProgressCellSimple

            ' This is Cnt as a percentage of MaxVal. For example, Cnt 25 and MaxVal 200 give 25 /
            ' 2 = 12.5.
            Dim perc As Double = ipcLst(i).MaxVal / 100
            perc = ipcLst(i).Cnt / perc
            perc = Math.Round(perc, 2)
            Dim maxValStr As String
            Dim percStr As String
            ' Values under 10 get two leading spaces. The "n" format gives two decimals, so 12.5
            ' becomes "12.50".
            If perc < 10 Then
                percStr = "  " & Format(perc, "n")
            Else
                percStr = Format(perc, "n")
            End If

            ' Pads MaxVal with two fewer spaces for each extra digit so the labels roughly line
            ' up, and values of six or more digits are not padded. For example, 200 with 12.5
            ' gives "      200 (12.50%)".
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
            prgBox.ToolTipText = maxValStr & " (" & percStr & "%)"
            prgBox.Text = maxValStr & " (" & percStr & "%)"

            viewRow.Cells.Add(prgBox)

            viewRow.Key = CInt(ipcLst(i).IpcId)

            _topCpcFrm.lstTopIpc.Rows.Add(viewRow.Key, viewRow)

            progressValue += (50 / ipcLst.Count)
            _topCpcFrm.progressbar.GrayPercent = CInt(progressValue)
            ' Lets the form repaint the progress bar between rows while this loop holds the UI
            ' thread.
            Application.DoEvents()
        Next

        _topCpcFrm.lstTopIpc.Visible = True

        _topCpcFrm.lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        _topCpcFrm.ipcSelected = True

        Dim rowVal As Double
        ' Sets the progress cells to the unrounded percentage. It maps viewRow.Index back to
        ' ipcLst, which only holds while rows are still in insertion order, so this loop must stay
        ' before the Sort.
        For Each viewRow As IxsaLix.Controls.SipViewRow In _topCpcFrm.lstTopIpc.Rows
            rowVal = ipcLst(viewRow.Index).MaxVal / 100
            rowVal = ipcLst(viewRow.Index).Cnt / rowVal
            viewRow.Cells(4).Value = rowVal
        Next

        ' Orders the rows by count, largest first, through the column named clmCount.
        _topCpcFrm.lstTopIpc.Sort(_topCpcFrm.lstTopIpc.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)

        _topCpcFrm.lstTopIpc.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
    End Sub

    Private Sub HideLoading()
        _topCpcFrm.progressbar.Visible = False
        _topCpcFrm.lblLoading.Visible = False
    End Sub

    Private Sub AddToInavSearch(ipcLst() As Int64, eclaChk As Boolean, cpcChk As Boolean, icoChk As Boolean, ipcChk As Boolean, smrtChk As Boolean) Handles _topCpcFrm.addToSearch
        RaiseEvent AddToSearch(ipcLst, eclaChk, cpcChk, icoChk, ipcChk, smrtChk)
    End Sub

    Public ReadOnly Property IsVisible() As Boolean
        Get
            If _topCpcFrm.Visible = False Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' A level change fetches again without a member list, as a refresh at the chosen level.
    ''' </summary>
    Private Sub IpcLvlChanged(ipcLvl As Int16, svrTabId As Int64, range As Int64) Handles _topCpcFrm.ipcLvlChanged
        CreateTopCpcList(svrTabId, range, Nothing, True, ipcLvl)
    End Sub

    ''' <summary>
    ''' Same as the handler above, but the member list is kept, so the new level is counted over
    ''' those members only.
    ''' </summary>
    Private Sub IpcLvlChangedMemlst(ipcLvl As Int16, memLst() As Int64, svrTabId As Int64, range As Int64) Handles _topCpcFrm.ipcLvlChangedMemLst
        CreateTopCpcList(svrTabId, range, memLst, True, ipcLvl)
    End Sub

#End Region

End Class
