Option Explicit On
Option Strict Off

Imports LngSelect
Imports IxsaLix.Controls
Imports IxsaLix.Forms
Public Class FormTopAppUserClass

    ''' <summary>
    ''' Dieses Ereigniss teilt mit, dass die Daten der Bewerber jetzt in den Suchbereich eingefügt werden sollen
    ''' </summary>
    ''' <param name="lst">Eine Liste die als Key die ApplicantId enthält und 
    ''' als Value der Name des Bewerbers oder der Firma</param>
    ''' <remarks></remarks>
    Public Event AddToSearch(ByVal lst As System.Collections.Generic.Dictionary(Of Long, String))

    Public Sub New()
        InitializeComponent()
        Me.Text = LngSelect.LocalisationDb.GetLng(2776) 'Top Applicants
        Me.Text &= " "
        Me.Text &= LngSelect.LocalisationDb.GetLng(2862) 'Anzeige top Bewerber, die einer oder allen Klassen angehören
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdAddToSrch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToSrch.Click
        Try
            AddSelectedToSearch()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Übernimmt die angehackten Bewerber in die Suche
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddSelectedToSearch()
        Dim lst As New System.Collections.Generic.Dictionary(Of Long, String)
        For Each row As SipViewRow In Me.lstTopApp.Rows
            ' Column 0 holds the tick box. With Option Strict Off, the comparison with True is
            ' resolved at run time.
            If row.Cells(0).Value = True Then
                ' The applicant id is taken from the global list at the row's rank, which is its
                ' position there, so applicants that share a name keep their own ids.
                Dim id As Long = MeGlob.Glob.appLstUserClass(row.Cells(1).Value - 1).ApplicantId
                ' Add throws only if the list holds an id twice. The click handler catches this and
                ' reports it.
                lst.Add(id, CType(row.Cells(2).Value, String))
            End If
        Next
        RaiseEvent AddToSearch(lst)
    End Sub

    Private Sub FormTopApp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the global reference so that it never points at a closed form.
        MeGlob.Glob.frmTpAppUserClass = Nothing
    End Sub

    Private Sub lstTopApp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstTopApp.KeyDown
        Dim row As SipViewRow
        If e.KeyCode = Keys.Space Then
            ' Space flips the tick of every selected row, not just the current one.
            For Each row In Me.lstTopApp.SelectedRows
                If row.Cells(0).Value = True Then
                    row.Cells(0).Value = False
                Else
                    row.Cells(0).Value = True
                End If
            Next
        End If
    End Sub

    Private Sub FormTopApp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim hIcon As IntPtr = My.Resources.diagram4.GetHicon()
        Using tmpIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
            Me.Icon = CType(tmpIcon.Clone(), System.Drawing.Icon)
        End Using
        IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)
        btnHelp.Text = "?"
        btnHelp.Font = New Font(btnHelp.Font, FontStyle.Bold)
        btnHelp.ForeColor = Color.Blue
        btnHelp.ToolTip = LngSelect.LocalisationDb.GetLng(2511) 'Help
        btnHelp.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.UserDefined
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Dim srcRow As SipViewRow
        Dim iSrcRow As Integer
        If Me.smrtTxtBox.Text = "" Then
            Dim ds As New DialogBox()
            ds.ShowOk(LocalisationDb.GetLng(359)) 'Bitte tragen sie einen Suchtext ein
            Exit Sub
        Else
            If Me.lstTopApp.Rows.Count < 1 Then
                Dim ds As New DialogBox()
                ds.ShowOk(LocalisationDb.GetLng(784)) ' Es sind keine Bewerber vorhanden
                Exit Sub
            End If
            ' The name must match exactly, and the last match wins. If no row matches, iSrcRow
            ' stays -1, nothing gets selected and a beep sounds.
            iSrcRow = -1
            For Each srcRow In Me.lstTopApp.Rows
                If srcRow.Cells(2).Value = Me.smrtTxtBox.Text Then
                    iSrcRow = srcRow.Index
                End If
            Next
            ' All selections are cleared first, so only the match stays selected.
            For Each orgRow As DataGridViewRow In Me.lstTopApp.RowsOrg
                orgRow.Selected = False
            Next
            If iSrcRow < 0 Then
                Beep()
                Exit Sub
            End If
            Me.lstTopApp.ScrollToRow(iSrcRow)
            Me.lstTopApp.RowsOrg(iSrcRow).Selected = True
        End If
    End Sub

    Private Sub cmdOpenApplicantClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenApplicantClass.Click
        Try
            OpenApplicantClass()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Zeigt den Dialog zum Zuweisen der Bewerber zum Formular
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OpenApplicantClass()
        ' CInt throws on ids outside the Integer range. OpenApplicantClass does not catch this, so
        ' it reaches the click handler.
        Dim ds As ApplicantClass2.AssignApplicantToGroupDialog = ApplicantClass2.AssignApplicantToGroupDialog.OpenDialog( _
            CInt(MeGlob.Glob.User.Id), CInt(MeGlob.Glob.serverTabId))
        ds.Show()
    End Sub

    Private Sub cmdDeslAll_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeslAll.Click
        Dim row As SipViewRow
        For Each row In Me.lstTopApp.Rows
            row.Cells(0).Value = False
        Next row
    End Sub

    ''' <summary>
    ''' Handles the help button and F1 alike.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click, Me.HelpRequested

        Try
            SipServerComm.HelpLink.OpenHelp("G_Lnk_Help_TopApp_")
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
