' Shows a ranked list of top applicants in a grid and passes the user's choices back to its host
' through events. The grid's column 0 is a tick box, column 1 the 1-based rank and column 2 the
' name. Ticked rows are turned into applicant ids by rank position in the shared
' MeGlob.Glob.appLstAutoClass list, so that list must hold the applicants in the same order as
' their ranks. The host reloads the grid when UpdateList is raised, and ticked applicants can be
' sent to the search or added to user groups.
Imports IxsaLix
Imports ApplicantClass2

Public Class FormTopAppAutoClass
    Public Delegate Sub AddToSearchEventHandler(lst As Dictionary(Of Long, String))

    ''' <summary>
    ''' Shows that someone wants to add applicants to search
    ''' </summary>
    ''' <remarks>lst contains Atid and name of applicant</remarks>
    Public Event AddToSearch As AddToSearchEventHandler

    ''' <summary>
    ''' cnt is the number of applicants to load, and svrTabId is always MeGlob.Glob.serverTabId.
    ''' </summary>
    Public Delegate Sub UpdateListEventHandler(cnt As Integer, svrTabId As Long)

    ''' <summary>
    ''' Shows that the list has to be reloaded with the given number of applicants
    ''' </summary>
    Public Event UpdateList As UpdateListEventHandler

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = LngSelect.LocalisationDb.GetLng(2776)
        ' The title is two localised texts joined by a single space.
        Me.Text += " "
        Me.Text += LngSelect.LocalisationDb.GetLng(2862)
    End Sub

    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdAddToSrch_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddToSrch.Click

        Dim list As New Dictionary(Of Long, String)()
        For Each row As IxsaLix.Controls.SipViewRow In lstTopApp.Rows
            ' Column 0 holds the tick box, column 1 the rank and column 2 the applicant name. A
            ' ticked row takes the atid at its rank's position in the list, so applicants that
            ' share a name keep their own atids.
            If row.Cells(0).Value = True Then

                ' Ranks start at 1 and the list starts at 0, so rank 3 reads appLstAutoClass(2).
                Dim atId = MeGlob.Glob.appLstAutoClass(row.Cells(1).Value - 1).ApplicantId

                ' Only the first ticked row for each atid is kept when two rows resolve to the
                ' same atid.
                If Not list.ContainsKey(atId) Then
                    list.Add(atId, CStr(row.Cells(2).Value))
                End If
            End If
        Next
        ' Raised even when nothing is ticked, in which case the handler gets an empty dictionary.
        RaiseEvent AddToSearch(list)

    End Sub

    Private Sub FormTopApp_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the shared reference so that it no longer points at this closed form.
        MeGlob.Glob.frmTpAppAutoClass = Nothing

    End Sub

    Private Sub lstTopApp_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lstTopApp.KeyDown
        ' Space flips the tick of each selected row on its own, so a mixed selection is not made
        ' uniform.
        If e.KeyCode = Keys.Space Then
            For Each row As IxsaLix.Controls.SipViewRow In lstTopApp.SelectedRows
                If row.Cells(0).Value = True Then
                    row.Cells(0).Value = False
                Else
                    row.Cells(0).Value = True
                End If
            Next
        End If
    End Sub

    Private Sub FormTopApp_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' GetHicon creates an unmanaged icon handle, and Icon.FromHandle does not own it. The
        ' clone gives the form its own icon, so the handle can be destroyed afterwards.
        Dim hIcon As IntPtr = My.Resources.diagram4.GetHicon
        Using tmpIcon = System.Drawing.Icon.FromHandle(hIcon)
            Me.Icon = CType(tmpIcon.Clone(), System.Drawing.Icon)
        End Using
        IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)
        ' When this changes the index, cmbTopCnt_SelectedIndexChanged runs and asks the host for
        ' the first 100 applicants.
        cmbTopCnt.SelectedIndex = 0

        btnHelp.Text = "?"
        btnHelp.Font = New Font(btnHelp.Font, FontStyle.Bold)
        btnHelp.ForeColor = Color.Blue
        btnHelp.ToolTip = LngSelect.LocalisationDb.GetLng(2511)
        btnHelp.ButtonStyle = LngSelect.LocalisedControls.SipSimpleButton.SipSimpleButtonStyle.Office12
    End Sub

    Private Sub cmdSearch_Click(sender As System.Object, e As System.EventArgs) Handles cmdSearch.Click

        ' An empty search text or an empty grid shows a localised message, and nothing is
        ' searched.
        If smrtTxtBox.Text = "" Then
            Dim dlg As New IxsaLix.Forms.DialogBox()
            dlg.ShowOk(LngSelect.LocalisationDb.GetLng(359))
            Exit Sub
        End If
        If lstTopApp.Rows.Count < 1 Then
            Dim dlg As New IxsaLix.Forms.DialogBox()
            dlg.ShowOk(LngSelect.LocalisationDb.GetLng(784))
            Exit Sub
        End If

        Dim index As Integer = -1
        For Each row As IxsaLix.Controls.SipViewRow In lstTopApp.Rows
            ' When no name matches, index stays -1, no row is selected and a beep sounds.
            ' With duplicate names the last match wins.
            If row.Cells(2).Value = smrtTxtBox.Text Then
                index = row.Index
            End If
        Next

        ' The match's Index selects the same position in RowsOrg, so every earlier selection is
        ' cleared first and only the match stays selected.
        For Each row As DataGridViewRow In lstTopApp.RowsOrg
            row.Selected = False
        Next

        If index < 0 Then
            Beep()
            Exit Sub
        End If

        lstTopApp.ScrollToRow(index)
        lstTopApp.RowsOrg(index).Selected = True


    End Sub


    ''' <summary>
    ''' Returns the atids of ticked rows in grid order, with the same rank lookup as
    ''' cmdAddToSrch_Click. Unlike that handler it keeps duplicates. If no row is ticked the list is
    ''' empty.
    ''' </summary>
    Public Function GetSelectedAtIds() As List(Of Long)
        Dim atIds As New List(Of Long)()

        For Each row As IxsaLix.Controls.SipViewRow In lstTopApp.Rows
            If row.Cells(0).Value = True Then

                ' find atid at the row's rank
                Dim atId As Long = MeGlob.Glob.appLstAutoClass(row.Cells(1).Value - 1).ApplicantId

                atIds.Add(atId)
            End If
        Next

        Return atIds

    End Function

    ''' <summary>
    ''' Runs only if the group dialog returns OK. The ticked atids are read once and sent to each
    ''' chosen group in a separate server call. A failure for one group is reported and shown, and
    ''' the loop then goes on to the next group.
    ''' </summary>
    Sub AssignSelectedToGroup()

        Using frm As New SelectUserAssGroupDialog(MeGlob.Glob.User.Id)
        If frm.ShowDialog() = DialogResult.OK Then
            ' Add selected list to group
            Dim atIds = GetSelectedAtIds()
            For Each grpIds In frm.GetSelectedGroupsIds()
                Try

                    Dim ass As New SipServerComm.UserAss()
                    ass.UserId = MeGlob.Glob.User.Id
                    ass.AddAtToGrp(grpIds, atIds)

                Catch ex As Exception
                    Diagnostics.ErrorReporting.ReportError(ex)
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                End Try

            Next
        End If
        End Using
    End Sub

    Private Sub SipSimpleButton1_Click(sender As System.Object, e As System.EventArgs)
        Try
            ' Catches errors raised outside the per-group handling, such as errors from opening
            ' the dialog.
            AssignSelectedToGroup()
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmbTopCnt_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbTopCnt.SelectedIndexChanged
        ' The index maps to a count: 0 gives 100, 1 gives 500, 2 gives 1000, 3 gives 5000 and 4
        ' gives 9999. Any other index, such as -1, leaves the grid empty and raises nothing.
        Dim cnt As Integer = cmbTopCnt.SelectedIndex
        ' Rows and columns are cleared before the event, so the host rebuilds the grid from
        ' scratch.
        lstTopApp.Rows.Clear()
        lstTopApp.Columns.Clear()


        If cnt = 0 Then
            RaiseEvent UpdateList(100, MeGlob.Glob.serverTabId)
        ElseIf cnt = 1 Then
            RaiseEvent UpdateList(500, MeGlob.Glob.serverTabId)
        ElseIf cnt = 2 Then
            RaiseEvent UpdateList(1000, MeGlob.Glob.serverTabId)
        ElseIf cnt = 3 Then
            RaiseEvent UpdateList(5000, MeGlob.Glob.serverTabId)
        ElseIf cnt = 4 Then
            RaiseEvent UpdateList(9999, MeGlob.Glob.serverTabId)
        End If
    End Sub

    Private Sub cmdDeselAll_Click(sender As System.Object, e As System.EventArgs) Handles cmdDeslAll.Click
        For Each row As IxsaLix.Controls.SipViewRow In lstTopApp.Rows
            row.Cells(0).Value = False
        Next
    End Sub


    Private Sub cmdOpenApplicantClass_Click(sender As System.Object, e As System.EventArgs) Handles cmdOpenApplicantClass.Click
        Try
            OpenApplicantClass()
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub OpenApplicantClass()
        ' Open applicant class 
        Dim tDlg As AssignApplicantToGroupDialog = AssignApplicantToGroupDialog.OpenDialog(MeGlob.Glob.User.Id, MeGlob.Glob.serverTabId)
        ' Show opens the dialog without blocking, so this form stays usable while it is open.
        tDlg.Show()
    End Sub


    ''' <summary>
    ''' Handles both the button and the form's HelpRequested event, so F1 opens the same help page.
    ''' A failure is reported and shown rather than thrown.
    ''' </summary>
    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click, MyBase.HelpRequested
        Try
            SipServerComm.HelpLink.OpenHelp("G_Lnk_Help_TopApp_")
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try

    End Sub


End Class
