' A dialog that lists applicants in a grid whose first column holds a check flag. The user can
' tick rows, toggle all of them or search by the text in column 2. The form does no processing of
' its own; it raises OkClicked or ExcelExport and leaves the work to the handlers. OkClicked is
' raised only when at least one row is ticked, otherwise an error dialog appears.
Imports LngSelect
Imports LngSelect.LocalisedControls
Imports IxsaLix
Imports IxsaLix.Controls
Imports IxsaLix.Forms

Public Class ApplicantsOverviewForm
    ''' <summary>
    ''' event is raised if ok was clicked
    ''' </summary>
    Public Event OkClicked()

    ''' <summary>
    ''' Event is raised because excel export was clicked
    ''' </summary>
    Public Event ExcelExport()

    ''' <summary>
    ''' Records the last action of the select-all button, not the real tick state, so after manual
    ''' unticking the next click may still clear every row.
    ''' </summary>
    Private mIsSelAll As Boolean = False

    Public Sub New()
        InitializeComponent()
        Me.Text = LocalisationDb.GetLng(2776)
        ' GetHicon creates an unmanaged handle that Icon.FromHandle does not own, so the icon is
        ' cloned before disposal and the handle destroyed explicitly.
        Dim hIcon As IntPtr = My.Resources.chart.GetHicon
        Using tmpIcon As Icon = Icon.FromHandle(hIcon)
            Me.Icon = CType(tmpIcon.Clone(), Icon)
        End Using
        IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)
    End Sub

    Private Sub lstTopApp_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles lstTopApp.KeyPress
        ' Character 32 is the space key; each selected row flips its own tick, so a mixed
        ' selection stays mixed but inverted.
        If e.KeyChar = Convert.ToChar(32) Then
            'get the whole selection!
            For Each row As SipViewRow In lstTopApp.Rows
                If row.Selected Then
                    If row.Cells(0).Value = False Then
                        row.Cells(0).Value = True
                    Else
                        row.Cells(0).Value = False
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Dim selCnt As Integer = 0
        For Each row As SipViewRow In lstTopApp.Rows
            ' Counts ticked rows by the first-column flag; row selection itself plays no part in
            ' enabling OK.
            If row.Cells(0).Value Then selCnt += 1
        Next

        If selCnt > 0 Then
            RaiseEvent OkClicked()
        Else
            Dim diag As New DialogBox
            diag.ShowError("No applicant selected")
        End If
    End Sub

#Region "SRC"

    ''' <summary> 
    ''' search function button was clicked
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        If textBoxSmrt.Text = "" Then
            Dim diag As New DialogBox
            diag.ShowOk(LocalisationDb.GetLng(359))
            Exit Sub
        End If
        If lstTopApp.RowCount < 1 Then
            Dim diag As New DialogBox
            diag.ShowOk(LocalisationDb.GetLng(784))
            Exit Sub
        End If
        ' If no row matches, this stays -1, nothing is selected and a beep sounds. With several
        ' matches the last one wins.
        Dim scrollPos As Integer = -1
        For Each row As SipViewRow In lstTopApp.Rows
            ' Exact, case-sensitive string comparison against column 2, so partial names never
            ' match.
            If CStr(row.Cells(2).Value) = textBoxSmrt.Text Then
                scrollPos = row.Index
            End If
        Next
        If scrollPos < 0 Then
            Beep()
            Exit Sub
        End If
        lstTopApp.ScrollToRow(scrollPos)
        lstTopApp.RowsOrg(scrollPos).Selected = True
    End Sub
#End Region

#Region "Export Evts"
    ''' <summary>
    ''' Excel export was clicked
    ''' </summary>
    Private Sub btnExcelExport_Click(sender As System.Object, e As System.EventArgs) Handles btnExport.Click
        RaiseEvent ExcelExport()
    End Sub

#End Region
#Region "Selection"
    Private Sub btnSelAll_Click(sender As System.Object, e As System.EventArgs) Handles btnSelAll.Click
        ' The same button alternates between ticking and unticking every row.
        If mIsSelAll = False Then
            For Each row As SipViewRow In lstTopApp.Rows
                row.Cells(0).Value = True
            Next
            mIsSelAll = True
        Else
            For Each row As SipViewRow In lstTopApp.Rows
                row.Cells(0).Value = False
            Next
            mIsSelAll = False
        End If
    End Sub

#End Region
End Class
