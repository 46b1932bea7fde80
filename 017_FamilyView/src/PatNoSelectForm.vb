' A small input dialog with a localised title that closes with OK only when its text box holds
' text, and with Abort otherwise.
Imports LngSelect

Public Class PatNoSelectForm
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = LngSelect.LocalisationDb.GetLng(2847)
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' An empty box counts as cancelling, so a caller that gets OK always has a non-empty
        ' entry.
        If txtPatNo.Text.Length > 0 Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            Me.DialogResult = DialogResult.Abort
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancl_Click(sender As Object, e As EventArgs) Handles cmdCancl.Click
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub PatNoSelectForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the info label from growing past the text box's current size after each resize.
        lblInfo.MaximumSize = txtPatNo.Size
    End Sub
End Class
