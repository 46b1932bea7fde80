' Lets the user attach a new link to one document: the path can be typed or picked with a file
' dialog, and OK passes the title, path and info to DocumentLinkBrowserFunctions.AddLink together
' with the document id given at construction.
Imports IxsaLix.Diagnostics
Imports LngSelect
Imports SipServerComm
Public Class FormAddDocumentLink

    Dim gUserId As Integer
    ''' <summary>
    ''' Id of the document that the link created on OK is attached to.
    ''' </summary>
    Dim gDocId As Integer

    Public Sub New(ByVal userId As Integer, ByVal docId As Integer)
        MyBase.New()
        Me.InitializeComponent()
        ' Runs after InitializeComponent because the controls must exist before their captions can
        ' be replaced with localised texts.
        cmdCancel.Text = LocalisationDb.GetLng(24)
        cmdOK.Text = LocalisationDb.GetLng(122)
        cmdBrowse.Text = LocalisationDb.GetLng(158)
        lblTitle.Text = LocalisationDb.GetLng(73)
        lblDocument.Text = LocalisationDb.GetLng(2612)
        Me.Text = LocalisationDb.GetLng(2644)
        gUserId = userId
        gDocId = docId
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim ofdDoc As OpenFileDialog
        ofdDoc = New OpenFileDialog
        Try
            ofdDoc.Multiselect = False
            If ofdDoc.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtDocument.Text = ofdDoc.FileName
            End If
        Finally
            ' The Finally block disposes the dialog whether ShowDialog returns or throws.
            ofdDoc.Dispose()
        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' AddLink reports and displays any failure itself, so no handling is needed here; the
        ' document text box supplies the href.
        DocumentLinkBrowserFunctions.AddLink(gDocId, txtTitle.Text, txtDocument.Text, txtInfo.Text)
    End Sub

    ''' <summary>
    ''' Handles both the help button and the form's HelpRequested event, so pressing F1 opens the
    ''' same help page.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click, Me.HelpRequested
        HelpLink.OpenHelp("G_Lnk_Help_DocLnk_")
    End Sub
End Class
