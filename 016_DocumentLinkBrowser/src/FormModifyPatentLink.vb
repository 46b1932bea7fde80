Imports LngSelect
Imports IxsaLix.Diagnostics

''' <summary>
''' Dialog that edits one patent link. The number, the family mark and the info start with the
''' values of the link, and changes are saved only from OK.
''' </summary>
Public Class FormModifyPatentLink
	Private gUserId As Integer
	Private gDocId As Integer
	Private gLinkId As Integer

	''' <summary>
	''' Setting txtPatentNumber.Text here already raises TextChanged, so the starting number is
	''' validated and cmdOK enabled or disabled before the dialog shows. The check box is on exactly
	''' when the href ends with "?family", the suffix that PatentLink.GetPatentLink adds for a
	''' family link.
	''' </summary>
	Public Sub New(ByVal userId As Integer, ByVal docId As Integer, ByVal linkId As Integer, ByVal href As String, ByVal info As String)
		InitializeComponent()
		Me.cmdCancel.Text = LocalisationDb.GetLng(24)
		Me.cmdOK.Text = LocalisationDb.GetLng(122)
		Me.cbxZenvaTec.Text = LocalisationDb.GetLng(159)
		Me.lblPatentNumber.Text = LocalisationDb.GetLng(2424)
		Me.Text = LocalisationDb.GetLng(2646)
		Me.gUserId = userId
		Me.gDocId = docId
		Me.gLinkId = linkId
		Me.txtPatentNumber.Text = DocumentLinkBrowserFunctions.GetPatentName(href, False)
		Me.cbxZenvaTec.Checked = href.EndsWith("?family")
		Me.txtInfo.Text = info
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Try
			Dim patentLinker As PatentLink = New PatentLink()
			Dim patentLinkText As String = patentLinker.GetPatentLink(Me.txtPatentNumber.Text.ToUpper(), Me.cbxZenvaTec.Checked)
			DocumentLinkBrowserFunctions.UpdateLink(Me.gDocId, Me.gLinkId, DocumentLinkBrowserFunctions.GetPatentName(patentLinkText, True), patentLinkText, Me.txtInfo.Text)
		Catch ex As Exception
			' When the build or the save fails, the error is reported and shown, and the dialog
			' stays open with the values entered.
			ErrorReporting.ReportError(ex)
			MsgBox(ex.Message, MsgBoxStyle.Critical)
		End Try
	End Sub

	Private Sub txtPatentNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPatentNumber.TextChanged
		' OK can be clicked only while the current text passes ValidatePatentNumber, so
		' cmdOK_Click gets a number that passed it.
		If DocumentLinkBrowserFunctions.ValidatePatentNumber(Me.txtPatentNumber.Text) = False Then
			Me.txtPatentNumber.ForeColor = Color.Red
			Me.cmdOK.Enabled = False
		Else
			Me.txtPatentNumber.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
			Me.cmdOK.Enabled = True
		End If
	End Sub
End Class
