Imports QualeVo.Common
Imports QualeVo.Download

Namespace GUI
    ''' <summary>
    ''' Owns the progress form, which runs on its own STA thread, and routes progress and list
    ''' updates to it; updates arriving while the list is in a multi edit are held back and replayed
    ''' when the outermost edit ends.
    ''' </summary>
    Friend Class GuiInterface

        Private m_oFrmObjLock As LockableSemaphore = New LockableSemaphore(False)  'used to block multi access to the following variable 
        Private WithEvents m_oFrmObj As fDwnldOverview 'shared access -> use Property m_oFrm to access m_oFrmObj
        ''' <summary>
        ''' While set, page and document progress updates are dropped, not deferred.
        ''' </summary>
        Private m_bDocProgressLocked As Boolean 'actively disables updates from doc progress

        Private m_sLastDocPrgsCapSave As String
        Private m_sLastDocPrgsCap As String

#Region "State Vars"

        Private m_oList As DwnldListView
        Private m_oFormThread As Threading.Thread
        Private m_oFormCreated As New Threading.AutoResetEvent(False)
        Private m_oFormClosed As New Threading.AutoResetEvent(False)

        Private m_lAutoRemoveStats As New FlagField '11-01-2010
        Private m_oInUpdateSection As New Threading.Mutex(False)
        Private m_oPendingUpdates As New List(Of ILoadListItem)

        'Saves GUI updates from other stations when the GUI is in a "list update mode" (e.g. NOT scrolling, NOT repainting, etc)
        'basically if we are frozen we do these updates later, when we thaw. 
        Private m_lLastPgLoad As Integer = -1
        ''' <summary>
        ''' -1 marks that no progress update is pending; a newer value replaces an older one, so
        ''' only the latest is replayed.
        ''' </summary>
        Private m_dLastDocLoad As Double = -1
        Private m_lLastLoadCount As Integer = -1
        Private m_lLastMaxDocCount As Integer = -1


#End Region 'State Vars

#Region "Event Handlers"

        Private WithEvents m_oGuiEvents As GuiEventManager

#End Region 'Event Handlers


        Sub New()

            Me.m_lAutoRemoveStats.reset()

        End Sub

        Public Function isInAutoRemove(ByVal lStat As eLdStat) As Boolean
            Return m_lAutoRemoveStats.isPartlySet(lStat)
        End Function


#Region "Properties"

        Private Property m_oFrm As fDwnldOverview
            Get
                If m_oFrmObj Is Nothing Then
                    Return Nothing
                Else
                    ' A disposed form is dropped here so callers see Nothing and a new one can be
                    ' created.
                    If m_oFrmObj.IsDisposed Then m_oFrmObj = Nothing
                    Return m_oFrmObj
                End If
            End Get
            Set(value As fDwnldOverview)
                m_oFrmObj = value
            End Set
        End Property

        Public ReadOnly Property guiEvents() As GuiEventManager
            Get
                ' Created on first use; if the form already exists it gets the same manager, so
                ' its requests reach the same handlers.
                If (Me.m_oGuiEvents Is Nothing) Then
                    Me.m_oGuiEvents = New GuiEventManager

                    If Not m_oFrm Is Nothing Then
                        m_oFrm.guiEvents = Me.m_oGuiEvents
                    End If

                End If

                Return m_oGuiEvents
            End Get
        End Property

#End Region 'Properties


#Region "Form"

        Private Sub showForm()

            If m_oFrm Is Nothing Then

                Try
                    m_oFrmObjLock.lock()

                    ' Checked again under the lock so two callers cannot both start a form thread.
                    If m_oFrm Is Nothing Then
                        m_oFormThread = New Threading.Thread(New Threading.ThreadStart(AddressOf Me.THREAD_FORM))

                        m_oFormThread.Name = "FORMTHREAD"
                        m_oFormThread.SetApartmentState(Threading.ApartmentState.STA)

                        m_oFormCreated.Reset()
                        m_oFormThread.Start()

                        ' Blocks until the form thread has created the form, so m_oFrm and m_oList
                        ' are set when this returns.
                        m_oFormCreated.WaitOne()
                    End If

                Finally
                    m_oFrmObjLock.unlock()
                End Try

            End If

            Me.ensureVisibility()

        End Sub

        Private Sub THREAD_FORM()

            Dim oEvents As GuiEventManager = guiEvents

            'creates a new m_oFrm element running on the calling thread.
            m_oFrmObj = New fDwnldOverview
            m_oList = m_oFrmObj.lvPatents

            Dim oFrm As fDwnldOverview = m_oFrmObj

            ' showForm resumes from here.
            m_oFormCreated.Set()
            m_oFrmObj.guiEvents = oEvents

            ' Pumps the form's messages on this thread, polling every 100 ms, until hideForm sets
            ' m_oFormClosed or the form is disposed.
            While Not m_oFormClosed.WaitOne(100, False) AndAlso Not oFrm.IsDisposed
                System.Windows.Forms.Application.DoEvents()
            End While

            oFrm.Dispose()

        End Sub

        Private Sub hideForm()

            m_oFrmObjLock.lock()

            Try

                resetForm()
                m_oFrm.Hide()
                m_oList = Nothing
                m_oFrm = Nothing

                ' Lets the form thread's message loop end.
                m_oFormClosed.Set()

            Finally
                Me.m_oFrmObjLock.unlock()
            End Try

        End Sub

#End Region 'Form


#Region "Handling Access to Form Objects"
        'One thing to remeber is that anything referencing m_oFrm or m_oList
        'from beyond the class local GuiInterface boundary HAS TO leave the m_oFrmObjLock
        'released at the end of the method. You therefore have to call checkAndLockForm at
        'the beginning and unlockForm at the end.

        Public Sub resetForm()

            If m_oList Is Nothing Then Exit Sub

            m_oList.Clear()

        End Sub

        'Attempts to lock the form. Success is represented by returning true 
        'if success, call unlockForm after you are done with it. Failed calls
        'do not need to be followed by unlock calls.
        Private Function checkAndLockForm() As Boolean

            ' The lock is kept only while the form is visible; for a hidden or missing form it is
            ' released at once and False is returned.
            m_oFrmObjLock.WaitOne()
            Dim bUnlock As Boolean = Not Me.visible

            If bUnlock Then m_oFrmObjLock.release()

            Return Not bUnlock

        End Function

        'call only after successful call to checkAndLockForm, otherwise you would cause a synchronization error
        Private Sub unlockForm()
            m_oFrmObjLock.release()
        End Sub

        'call only after successful call to checkAndLockForm. Called from another thread than the form's,
        'it hands oCall to the form's thread, which runs such calls in the order they came, unlocks the
        'form and returns True; the caller then exits. The caller waits for nothing.
        Private Function postedToForm(ByVal oCall As Action) As Boolean
            If Not m_oFrm.InvokeRequired Then Return False
            m_oFrm.BeginInvoke(oCall)
            unlockForm()
            Return True
        End Function

#End Region 'Handling Access to Form Objects

        'We respect the user's display decisions and only set the window to visible if we were asked to 
        'under no circumstanced other than direct user input do we hide the window.
        Public Property visible() As Boolean
            Get
                If m_oFrm Is Nothing Then
                    Return False
                Else
                    Return m_oFrm.Visible
                End If
            End Get
            Set(ByVal value As Boolean)

                If Me.visible = value Then Exit Property

                If value Then
                    showForm()
                Else
                    hideForm()
                End If

            End Set
        End Property

        Public Sub setFormState(ByVal lState As System.Windows.Forms.FormWindowState)
            If Me.visible() Then m_oFrm.WindowState = lState
        End Sub

        Public ReadOnly Property oPatentList() As DwnldListView
            Get
                Return m_oList
            End Get
        End Property

        Public Sub setDocProgressLocked(ByVal bValue As Boolean)

            Me.m_bDocProgressLocked = bValue

        End Sub

        Public Sub setDocProgress(ByVal docLoad As Double, ByVal docCnt As Integer, _
                                  Optional ByVal caption As String = "", _
                                  Optional ByVal bPercentage As Boolean = True)

            If checkAndLockForm() = False Then Exit Sub
            If postedToForm(Sub() setDocProgress(docLoad, docCnt, caption, bPercentage)) Then Exit Sub

            'always make sure that the value is not larger than the maximum...
            Dim lCurVal As Double = 0
            Dim lMaxVal As Integer = 500
            Dim lValue As Integer = 0

            ' Ratio of loaded to total documents, capped at 1, with a count of 0 treated as 1;
            ' e.g. docLoad 3 and docCnt 4 give 0.75, shown as 375 of 500.
            lCurVal = Math.Min((docLoad / (Math.Max(docCnt, 1))), 1)
            lValue = Convert.ToInt32(lCurVal * lMaxVal)

            ' Properties are only written when they change.
            If m_oFrm.prgAllDocs.Maximum <> lMaxVal Then m_oFrm.prgAllDocs.Maximum = lMaxVal
            If m_oFrm.prgAllDocs.Value <> lValue Then m_oFrm.prgAllDocs.Value = lValue

            unlockForm()

        End Sub

        Public Sub ensureVisibility()

            ' Takes the lock directly instead of via checkAndLockForm, which would refuse a hidden
            ' form; an Exit Sub still releases it in the Finally block.
            Me.m_oFrmObjLock.WaitOne()

            Try
                If Me.m_oFrm Is Nothing Then Exit Sub

                m_oFrm.Show()
                m_oFrm.Visible = True
                bringToFront()
            Finally
                m_oFrmObjLock.release()
            End Try

        End Sub

        Public Sub bringToFront()
            If checkAndLockForm() = False Then Exit Sub
            If postedToForm(AddressOf bringToFront) Then Exit Sub
            m_oFrm.Activate()

            unlockForm()
        End Sub

        Public Sub startListMultiEdit()

            If checkAndLockForm() = False Then Exit Sub
            If postedToForm(AddressOf startListMultiEdit) Then Exit Sub

            m_oInUpdateSection.WaitOne()

            Try
                m_oList.BeginUpdate()
            Finally
                m_oInUpdateSection.ReleaseMutex()
                unlockForm()
            End Try

        End Sub

        Public Sub endListMultiEdit()

            If checkAndLockForm() = False Then Exit Sub
            If postedToForm(AddressOf endListMultiEdit) Then Exit Sub

            m_oInUpdateSection.WaitOne()
            Try
                m_oList.EndUpdate()

                'if we ended the last mulit edit than perform updates that were missed in the meantime
                If m_oList.inUpdate = False Then

                    ' Replays the last held document progress, then page progress, then held
                    ' entries, and resets each to its empty state.
                    If m_dLastDocLoad > -1 Then
                        updateDocLoad(m_dLastDocLoad, m_lLastLoadCount, m_lLastMaxDocCount)
                        m_dLastDocLoad = -1
                        m_lLastLoadCount = -1
                        m_lLastMaxDocCount = -1
                    End If

                    If m_lLastPgLoad > -1 Then
                        updatePgLoad(m_lLastPgLoad)
                        m_lLastPgLoad = -1
                    End If

                    If m_oPendingUpdates.Count > 0 Then
                        updateDocEntries(m_oPendingUpdates)
                        m_oPendingUpdates.Clear()
                    End If

                End If

            Finally
                m_oInUpdateSection.ReleaseMutex()
                unlockForm()
            End Try

        End Sub

        Public ReadOnly Property inUpdate() As Boolean
            Get
                ' With no visible form this returns False, so callers treat the list as not in an
                ' update.
                If checkAndLockForm() = False Then Exit Property
                Dim bRet As Boolean = m_oList.inUpdate

                unlockForm()

                Return bRet
            End Get
        End Property

        Public Sub updateDocEntry(ByVal oDocEty As DownloadDocument)
            If oDocEty Is Nothing Then Exit Sub
            If checkAndLockForm() = False Then Exit Sub
            If postedToForm(Sub() updateDocEntry(oDocEty)) Then Exit Sub

            m_oInUpdateSection.WaitOne()
            Try

                If Me.inUpdate = True Then
                    ' Each entry is held at most once however often it is reported.
                    If Not m_oPendingUpdates.Contains(oDocEty) Then m_oPendingUpdates.Add(oDocEty)
                Else
                    ' Entries whose status is set for auto removal are taken out of the list
                    ' instead of updated.
                    If Me.isInAutoRemove(oDocEty.loadStat) Then
                        'a document that has been allotted for remove does not survive further than to the next update.
                        'it does not appear changes of its entry would be visible. Its loadstatus is a bit lost in a sense
                        'and even if its reinserted its loadstat is logically de_allotted
                        m_oList.removeDocEntry(oDocEty)
                    Else
                        m_oList.updateDocEntry(oDocEty)
                    End If
                End If

            Finally
                m_oInUpdateSection.ReleaseMutex()
                unlockForm()
            End Try

        End Sub

        Public Sub updateDocEntries(ByVal oDocLst As List(Of ILoadListItem))

            If checkAndLockForm() = False Then Exit Sub
            If postedToForm(Sub() updateDocEntries(oDocLst)) Then Exit Sub

            m_oInUpdateSection.WaitOne()
            Try

                If Me.inUpdate = True Then
                    ' Every item must be a DownloadDocument or the loop throws.
                    For Each oEty As DownloadDocument In oDocLst
                        If Not m_oPendingUpdates.Contains(oEty) Then m_oPendingUpdates.Add(oEty)
                    Next
                Else
                    Dim oTmpLst As New List(Of ILoadListItem)
                    Dim oTrashLst As New List(Of ILoadListItem)

                    For Each oDoc As DownloadDocument In oDocLst
                        If Me.isInAutoRemove(oDoc.loadStat) Then
                            oTrashLst.Add(oDoc)
                        Else
                            oTmpLst.Add(oDoc)
                        End If
                    Next
                    ' Empty lists are skipped so the list is not called with nothing to do.
                    If oTmpLst.Count > 0 Then m_oList.updateDocEntries(oTmpLst)
                    If oTrashLst.Count > 0 Then m_oList.removeDocEntries(oTrashLst)
                End If

            Finally
                m_oInUpdateSection.ReleaseMutex()
                unlockForm()
            End Try

        End Sub

        Public Sub updatePgLoad(ByVal iPgLoad As Integer)

            If m_bDocProgressLocked Then Exit Sub 'the doc progress is locked while processing a doc

            If checkAndLockForm() = False Then Exit Sub
            If postedToForm(Sub() updatePgLoad(iPgLoad)) Then Exit Sub

            Try

                Dim sNewTxt As String = Language.getTxt(2056) & " " & iPgLoad.ToString
                ' Unchanged text needs no work, and the mutex is not yet held on this path.
                If m_oFrm.lblPgs.Text = sNewTxt Then Exit Try

                'this protects the list from being modifed from a separat download thread. 
                'All GUI operations on the list must go through the main thread! Otherwise
                'IllegalCrossThreadCallExceptions are likely to occur.

                m_oInUpdateSection.WaitOne()

                ' While held, only the last page value is kept. The mutex is released on each path
                ' here because the Finally block only unlocks the form.
                If Me.inUpdate = True Then
                    m_lLastPgLoad = iPgLoad
                    m_oInUpdateSection.ReleaseMutex()
                    Exit Try
                End If

                m_oFrm.lblPgs.Text = sNewTxt
                m_oInUpdateSection.ReleaseMutex()

            Finally
                unlockForm()
            End Try

        End Sub

        Public ReadOnly Property docProgressLocked() As Boolean
            Get
                Return m_bDocProgressLocked
            End Get
        End Property

        Public Sub updateDocLoad(ByVal docLoad As Double, ByVal lLoadCount As Integer, ByVal lMaxDocCount As Integer)

            If m_bDocProgressLocked Then Exit Sub 'the doc progress is locked while processing a doc

            If checkAndLockForm() = False Then Exit Sub
            If postedToForm(Sub() updateDocLoad(docLoad, lLoadCount, lMaxDocCount)) Then Exit Sub

            m_oInUpdateSection.WaitOne()

            Try
                If Me.inUpdate = True Then
                    m_dLastDocLoad = docLoad
                    m_lLastLoadCount = lLoadCount
                    m_lLastMaxDocCount = lMaxDocCount
                    Exit Try
                End If

                ' The label shows the raw count, 0 included; e.g. 2 of 0 reads "2/0" while the bar
                ' uses 1 as the total.
                m_oFrm.lblDcs.Text = Language.getTxt(2057) & " " & lLoadCount.ToString & "/" & lMaxDocCount.ToString
                If lMaxDocCount = 0 Then lMaxDocCount = 1 'avoid division by zero
                setDocProgress(docLoad, lMaxDocCount, Language.getTxt(2104))
            Finally
                m_oInUpdateSection.ReleaseMutex()
                unlockForm()
            End Try
        End Sub

#Region "Event Handlers"

        Private Sub m_oGuiEvents_AutoRemoveStat(ByVal lStat As eLdStat, ByVal bYes As Boolean) Handles m_oGuiEvents.AutoRemoveStat
            ' Statuses switched on here make updateDocEntry and updateDocEntries remove matching
            ' entries.
            If bYes Then Me.m_lAutoRemoveStats.setFlag(lStat) Else Me.m_lAutoRemoveStats.unsetFlag(lStat)
        End Sub

#End Region 'Event Handlers

    End Class

End Namespace
