''' <summary>
''' Modal dialog that gathers text typed by the user or pasted from the clipboard; the caller reads
''' PastedText after OK has set the dialog result. Paste replaces the box contents and selects all
''' of it, so further typing overwrites it.
''' </summary>
Public Class CustomTextPasteDialog
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = LngSelect.LocalisationDb.GetLng(2616)
    End Sub

    Private Sub cmdOk_Click( sender As System.Object,  e As System.EventArgs) Handles cmdOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ReadOnly Property PastedText() As String
        Get
            Return txtInput.Text
        End Get
    End Property

    Private Sub cmdPaste_Click( sender As System.Object,  e As System.EventArgs) Handles cmdPaste.Click
        Try
            txtInput.Text = Clipboard.GetText()
            txtInput.SelectionStart = 0
            txtInput.SelectionLength = txtInput.TextLength
        Catch ex As Exception
            ' Clipboard failures are reported here instead of propagating, and the box keeps its
            ' previous text.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub cmdClear_Click( sender As System.Object,  e As System.EventArgs) Handles cmdClear.Click
        txtInput.Text = ""
    End Sub
End Class
