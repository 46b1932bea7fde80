''' <summary>
''' A modal dialog whose OK and Cancel buttons record in sveChngs whether the caller should keep the
''' edited text, then close it.
''' </summary>
Public Class FormEditor
    Public sveChngs As Boolean

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        sveChngs = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        sveChngs = False
        Me.Close()
    End Sub
End Class
