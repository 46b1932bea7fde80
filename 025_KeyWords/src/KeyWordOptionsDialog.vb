''' <summary>
''' Lets the user edit four section weights held in shared PatentScore fields and four display flags
''' on the WordCountDialog passed in. The constructor localises the title, keeps the owner dialog,
''' then loads the current values into the controls. OK writes every control back and then calls
''' SavePatentScore. Cancel closes without writing anything.
''' </summary>
Public Class KeyWordOptionsDialog

    Protected m_wc As WordCountDialog

    Public Sub New(ByVal wc As WordCountDialog)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        translate()
        ' Add any initialization after the InitializeComponent() call.
        m_wc = wc
        ' setValues reads the flags through m_wc, so it must run after the assignment above;
        ' calling it earlier would raise a NullReferenceException.
        setValues()
    End Sub

    Protected Sub setValues()
        nudTitle.Value = PatentScore.scoreTitle
        nudAbstract.Value = PatentScore.scoreAbstract
        nudClaim.Value = PatentScore.scoreClaim
        nudDescription.Value = PatentScore.scoreDescription
        cbShowAnon.Checked = m_wc.ShowAnonWords
        cbShowDetails.Checked = m_wc.ShowDetails
        cbShowGroups.Checked = m_wc.ShowGroups
        cbShowSynonyms.Checked = m_wc.ShowSynonyms
    End Sub

    Protected Sub translate()
        Me.Text = LngSelect.LocalisationDb.GetLng(2590)
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' All values are assigned before SavePatentScore runs, so that call sees the edited scores
        ' and flags rather than the old ones.
        PatentScore.scoreTitle = nudTitle.Value
        PatentScore.scoreAbstract = nudAbstract.Value
        PatentScore.scoreClaim = nudClaim.Value
        PatentScore.scoreDescription = nudDescription.Value
        m_wc.ShowAnonWords = cbShowAnon.Checked
        m_wc.ShowGroups = cbShowGroups.Checked
        m_wc.ShowSynonyms = cbShowSynonyms.Checked
        m_wc.ShowDetails = cbShowDetails.Checked
        m_wc.SavePatentScore()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSetToDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetToDefault.Click

        ' Only the four score controls are reset and the checkboxes keep their state; nothing
        ' reaches PatentScore until OK is pressed, so Cancel still discards the defaults.
        nudTitle.Value = PatentScore.DefaultScoreTitle
        nudAbstract.Value = PatentScore.DefaultScoreAbstract
        nudClaim.Value = PatentScore.DefaultScoreClaim
        nudDescription.Value = PatentScore.DefaultScoreDescription

    End Sub

End Class
