' Edits an existing document link: the constructor fills the title, document and info boxes from
' the passed values, and OK sends the edited text with the stored document and link ids to
' UpdateLink. The dialog closes with DialogResult OK only if that call does not throw; otherwise
' the error is reported and shown and the dialog stays open. Browse only fills the document box
' with a chosen file path.
Imports LngSelect
Imports IxsaLix.Diagnostics.ErrorReporting
Imports SipServerComm
Imports DocumentLinkBrowser.DocumentLinkBrowserFunctions

Public Class FormModifyDocumentLink
    Dim gUserId As Integer
    Dim gDocId As Integer
    Dim gLinkId As Integer
    Dim gTitle As String
    Dim gHref As String
    Dim gInfo As String

    Sub New(ByVal userId As Integer, ByVal docId As Integer, ByVal linkId As Integer, ByVal title As String, ByVal href As String, ByVal info As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cmdCancel.Text = LocalisationDb.GetLng(24)
        cmdOK.Text = LocalisationDb.GetLng(122)
        cmdBrowse.Text = LocalisationDb.GetLng(158)
        lblTitle.Text = LocalisationDb.GetLng(73)
        lblDocument.Text = LocalisationDb.GetLng(2612)
        Me.Text = LocalisationDb.GetLng(2647)

        ' The ids are kept for use by OK, and the edit boxes are filled from the passed text
        ' values.
        gUserId = userId
        gDocId = docId
        gLinkId = linkId
        gTitle = title
        gHref = href
        gInfo = info
        txtTitle.Text = gTitle
        txtDocument.Text = gHref
        txtInfo.Text = gInfo

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' The help button and the form's own help request open the same topic.
        HelpLink.OpenHelp("G_Lnk_Help_DocLnk_")
    End Sub

    Private Sub FormModifyDocumentLink_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        HelpLink.OpenHelp("G_Lnk_Help_DocLnk_")
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            ' If UpdateLink throws, the result is not set and the form stays open.
            UpdateLink(gDocId, gLinkId, txtTitle.Text, txtDocument.Text, txtInfo.Text)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Try
            ' Cancelling the file dialog leaves the current path unchanged.
            Using fileDlg As New OpenFileDialog
            fileDlg.Multiselect = False

            If fileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtDocument.Text = fileDlg.FileName
            End If
            End Using
        Catch ex As Exception
            ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
