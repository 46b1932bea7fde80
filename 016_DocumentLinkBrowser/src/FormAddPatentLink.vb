' Dialog that builds a patent link from the typed number and checkbox, then adds it, with the info
' text, to the document given at construction; each edit revalidates the number and toggles OK.
Imports LngSelect
Imports IxsaLix.Diagnostics

Public Class FormAddPatentLink
	Private gUserId As Integer
	Private gDocId As Integer

	Public Sub New(ByVal userId As Integer, ByVal docId As Integer)
		InitializeComponent()
		Me.cmdCancel.Text = LocalisationDb.GetLng(24)
		Me.cmdOK.Text = LocalisationDb.GetLng(122)
		Me.cbxZenvaTec.Text = LocalisationDb.GetLng(159)
		Me.lblPatentNumber.Text = LocalisationDb.GetLng(2424)
		Me.Text = LocalisationDb.GetLng(2645)
		Me.gUserId = userId
		Me.gDocId = docId
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Try
			Dim patentLinker As PatentLink = New PatentLink()
			' The number is uppercased only here, so validation sees the raw text while the link
			' is built from the uppercased form.
			Dim patentLinkText As String = patentLinker.GetPatentLink(Me.txtPatentNumber.Text.ToUpper(), Me.cbxZenvaTec.Checked)
			' The link's display name is derived from the generated link text.
			DocumentLinkBrowserFunctions.AddLink(Me.gDocId, DocumentLinkBrowserFunctions.GetPatentName(patentLinkText, True), patentLinkText, Me.txtInfo.Text)
		Catch ex As Exception
			' On failure the error is reported and shown, and the dialog stays open.
			ErrorReporting.ReportError(ex)
			MsgBox(ex.Message, MsgBoxStyle.Critical)
		End Try

	End Sub

	Private Sub txtPatentNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPatentNumber.TextChanged
		' An invalid number turns red and disables OK.
		If DocumentLinkBrowserFunctions.ValidatePatentNumber(Me.txtPatentNumber.Text) = False Then
			Me.txtPatentNumber.ForeColor = Color.Red
			Me.cmdOK.Enabled = False
		Else
			Me.txtPatentNumber.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
			Me.cmdOK.Enabled = True
		End If
	End Sub
End Class
