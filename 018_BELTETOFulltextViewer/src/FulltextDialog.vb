' Shows one document's title, abstract, claim and description as a single formatted text in
' ShRtfBox1. RebuildText builds that text whenever a part changes or the Jump control toggles a
' section. It records where each section header starts so Jumper_OnJumpRequested can scroll to it.
' Search state is built lazily by InitSearch over the displayed text and dropped whenever the text
' or the search term changes. Navigation keys and highlighting toggles are passed to the host
' through events, and a user close only hides the form.
Imports BELTETO.TextHighlighting
Imports IxsaLix.Forms

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FulltextDialog

    Protected m_title As String = "Title"
    Protected m_abstract As String = "not available"
    Protected m_claim As String = "not available"
    Protected m_description As String = "not available"
    Public txtChang As String
    ''' <summary>
    ''' Character offsets of the section headers in the built text, set by RebuildText; 0 means the
    ''' section is hidden, and jump requests for it are then ignored.
    ''' </summary>
    Protected m_abstractpos As Integer
    Protected m_claimpos As Integer
    Protected m_descriptionpos As Integer
    Protected m_stayFixed As Boolean
    ''' <summary>
    ''' Zoom level taken from the mouse wheel and reapplied after each rebuild; the initial 0 is
    ''' treated as 1.
    ''' </summary>
    Dim zoomFactor As Double
    ''' <summary>
    ''' Nothing means InitSearch must build a new searcher before hits can be walked.
    ''' </summary>
    Protected m_searcher As TextSearcher

    Friend WithEvents Jumper As BELTETO.FulltextViewer.Jump

    ''' <summary>
    ''' Each setter rebuilds the whole text, so setting several parts one after another rebuilds
    ''' each time; SetCompleteText sets all four and rebuilds once.
    ''' </summary>
    Public Property Title()
        Get
            Return m_title
        End Get
        Set(ByVal value)
            m_title = value
            RebuildText()
        End Set
    End Property

    Public Property Abstract()
        Get
            Return m_abstract
        End Get
        Set(ByVal value)
            m_abstract = value
            RebuildText()
        End Set
    End Property

    Public Property Claim()
        Get
            Return m_claim
        End Get
        Set(ByVal value)
            m_claim = value
            RebuildText()
        End Set
    End Property

    Public Property Description()
        Get
            Return m_description
        End Get
        Set(ByVal value)
            m_description = value
            RebuildText()
        End Set
    End Property

    Public Sub SetCompleteText(ByVal title As String, ByVal abstract As String, ByVal clm As String, ByVal dsc As String)
        m_title = title
        m_abstract = abstract
        m_claim = clm
        m_description = dsc
        RebuildText()
    End Sub

    ''' <summary>
    ''' The setter only changes the check box; m_stayFixed follows through
    ''' cbStayFixed_CheckedChanged.
    ''' </summary>
    Public Property StayFixed() As Boolean
        Get
            Return m_stayFixed
        End Get
        Set(ByVal value As Boolean)
            cbStayFixed.Checked = value
        End Set
    End Property

    Public Event PreviousDoc()
    Public Event DocNotRelevant()
    Public Event NextDoc()

    Public Event RefreshAbstract()
    Public Event RefreshClaim()
    Public Event RefreshDescription()
    Public Event DisableHighl()
    Public Event EnableHighl()

    Public Sub New()

        ' Das Formular initialisieren
        InitializeComponent()
        ' Jumper must exist before RebuildText runs, because RebuildText reads its Show flags; the
        ' three jump controls share this one instance.
        Jumper = New Jump()

        ' Instanz von Jump Control initialisieren
        JumpToAbstract.Jump = Jumper
        JumpToClaim.Jump = Jumper
        JumpToDescription.Jump = Jumper

        lblCurrentHit.Text = ""

        ' Text anzeigen
        RebuildText()

    End Sub

    Private Sub FulltextDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShRtfBox1.ScrollToCharIdx(1)
    End Sub

    ''' <summary>
    ''' Worked offset with a two-character line break: title "T" gives "T" plus a break (length 3),
    ''' the blank line brings it to 5, so m_abstractpos becomes 5 and the abstract header starts
    ''' there.
    ''' </summary>
    Protected Sub RebuildText()
        Dim ptxt As New System.Text.StringBuilder("")

        Me.Text = m_title
        ptxt = ptxt.AppendLine(m_title)

        If Jumper.ShowAbstract Then
            ptxt = ptxt.AppendLine("")
            m_abstractpos = ptxt.Length
            ptxt = ptxt.AppendLine("< < A b s t r a c t > >")
            ptxt = ptxt.Append(m_abstract)
            ptxt = ptxt.AppendLine("")
        Else
            m_abstractpos = 0
        End If

        If Jumper.ShowClaim Then
            ptxt = ptxt.AppendLine("")
            m_claimpos = ptxt.Length
            ptxt = ptxt.AppendLine("< < C l a i m > >")
            ptxt = ptxt.Append(m_claim)
            ptxt = ptxt.AppendLine("")
        Else
            m_claimpos = 0
        End If

        If Jumper.ShowDescription Then
            ptxt = ptxt.AppendLine("")
            m_descriptionpos = ptxt.Length
            ptxt = ptxt.AppendLine("< < D e s c r i p t i o n > >")
            ptxt = ptxt.Append(m_description)
            ptxt = ptxt.AppendLine("")
        Else
            m_descriptionpos = 0
        End If

        Dim stext As New SearchFormattedTextWS
        stext.Text = ptxt.ToString
        ' The span from 0 to the title length is formatted as an extra section in black on white.
        stext.AddAdditionalSection(0, m_title.Length, True, False, False, False, "#000000", "#FFFFFF")
        ShRtfBox1.FormattedText = stext
        ' Scrolls back to the section currently selected in Jumper, so the view keeps its place
        ' after a rebuild.
        Jumper_OnJumpRequested(Jumper.SelDoc)

        ShRtfBox1.AllowDrop = False
        ShRtfBox1.EnableAutoDragDrop = False

        ' Old hits refer to the previous text, so the searcher is dropped; if a term is entered it
        ' is rebuilt at once, which keeps the hit label current.
        m_searcher = Nothing
        If Not String.IsNullOrEmpty(txtSearch.Text) Then
            InitSearch()
        End If

        ' The box is set to 1 and then to the saved factor, so a rebuild keeps the user's wheel
        ' zoom.
        ShRtfBox1.ZoomFactor = 1.0F
        Zoom()

    End Sub

    ''' <summary>
    ''' Hidden sections have offset 0, so requests for them do nothing; the title is always at 0.
    ''' </summary>
    Private Sub Jumper_OnJumpRequested(ByVal pos As JumpControl.Parts) Handles Jumper.OnJumpRequested
        If pos = JumpControl.Parts.title Then ShRtfBox1.ScrollToCharIdx(0)
        If pos = JumpControl.Parts.abstract And m_abstractpos > 0 Then ShRtfBox1.ScrollToCharIdx(m_abstractpos)
        If pos = JumpControl.Parts.claim And m_claimpos > 0 Then ShRtfBox1.ScrollToCharIdx(m_claimpos)
        If pos = JumpControl.Parts.description And m_descriptionpos > 0 Then ShRtfBox1.ScrollToCharIdx(m_descriptionpos)
    End Sub

    Private Sub Zoom()
        If (zoomFactor = 0) Then zoomFactor = 1
        ShRtfBox1.ZoomFactor = zoomFactor
    End Sub

    ''' <summary>
    ''' After the rebuild, the searcher is cleared and the zoom is reapplied here as well.
    ''' </summary>
    Private Sub Jumper_showAbstractChanged() Handles Jumper.showAbstractChanged
        RebuildText()
        m_searcher = Nothing
        ShRtfBox1.ZoomFactor = 1.0F
        Zoom()
    End Sub

    Private Sub Jumper_showClaimChanged() Handles Jumper.showClaimChanged
        RebuildText()
        m_searcher = Nothing
        ShRtfBox1.ZoomFactor = 1.0F
        Zoom()
    End Sub

    Private Sub Jumper_showDescriptionChanged() Handles Jumper.showDescriptionChanged
        RebuildText()
        m_searcher = Nothing
        ShRtfBox1.ZoomFactor = 1.0F
        Zoom()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShRtfBox1.EditSchema()
    End Sub

    ''' <summary>
    ''' Copies the check box state to the text box and tells the host whether highlighting is now on
    ''' or off.
    ''' </summary>
    Private Sub cbHighlighting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbEnableSchema.CheckedChanged
        ShRtfBox1.HighlightingEnabled = cbEnableSchema.Checked
        If Not cbEnableSchema.Checked Then
            RaiseEvent DisableHighl()
        Else
            RaiseEvent EnableHighl()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the check box in step when the box changes highlighting itself; setting Checked to its
    ''' current value raises no CheckedChanged, so the two handlers do not loop.
    ''' </summary>
    Private Sub ShRtfBox1_HighlightingEnabledChanged() Handles ShRtfBox1.HighlightingEnabledChanged
        cbEnableSchema.Checked = ShRtfBox1.HighlightingEnabled
    End Sub

    ''' <summary>
    ''' Every formatting pass asks the host to refresh all three sections.
    ''' </summary>
    Private Sub ShRtfBox1_TextChanged() Handles ShRtfBox1.TextFormatted
        RaiseEvent RefreshAbstract()
        RaiseEvent RefreshClaim()
        RaiseEvent RefreshDescription()
    End Sub

    ''' <summary>
    ''' A new term drops the searcher, so the next search starts from the first hit.
    ''' </summary>
    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        m_searcher = Nothing
        txtSearch.BackColor = Color.White
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            cmdSearch_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ShRtfBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ShRtfBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            cmdSearch_Click(Nothing, Nothing)
        End If
        ' Alt+Q, Alt+W and Alt+E ask the host for the previous document, to mark this one not
        ' relevant, or for the next one.
        If e.Alt Then
            If e.KeyCode = Keys.Q Then
                RaiseEvent PreviousDoc()
            End If
            If e.KeyCode = Keys.W Then
                RaiseEvent DocNotRelevant()
            End If
            If e.KeyCode = Keys.E Then
                RaiseEvent NextDoc()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeated clicks reuse the existing searcher from InitSearch, so each click advances to the
    ''' next hit.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdSearch.Click
        If InitSearch() Then
            JumpToNextHit()
        End If
    End Sub

    ''' <summary>
    ''' The term is padded with asterisks unless already present, e.g. "gear" becomes "*gear*" and
    ''' "*gear" becomes "*gear*". Returns False with a yellow box on an empty term and a red box on
    ''' zero hits.
    ''' </summary>
    Private Function InitSearch() As Boolean
        If String.IsNullOrEmpty(txtSearch.Text) Then
            txtSearch.BackColor = Color.Yellow
            txtSearch.Focus()
            Return False
        End If
        txtSearch.BackColor = Color.White
        If m_searcher Is Nothing Then
            m_searcher = New TextWCSearcher
            m_searcher.InitText(ShRtfBox1.Text)
            Dim s As String = txtSearch.Text
            If Not s.StartsWith("*") Then s = "*" & s
            If Not s.EndsWith("*") Then s = s & "*"
            m_searcher.Search(SearchExpression.GetSearchExpr(s, False))
        End If
        ' Shows the current hit against the total, e.g. "0/4" before the first jump.
        lblCurrentHit.Text = m_searcher.CurrentHit.ToString & "/" & m_searcher.HitCount.ToString
        If m_searcher.HitCount > 0 Then
            txtSearch.BackColor = Color.Green
        Else
            txtSearch.BackColor = Color.Red
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Must follow a True result from InitSearch. Past the last hit the searcher is dropped and the
    ''' label shows "Passed EOD", so the next search starts again from the top.
    ''' </summary>
    Public Sub JumpToNextHit()
        If m_searcher.Next Then
            txtSearch.BackColor = Color.Green
            ShRtfBox1.SelectionStart = m_searcher.FoundStart
            ShRtfBox1.SelectionLength = m_searcher.FoundLenght
            ShRtfBox1.Focus()
            lblCurrentHit.Text = m_searcher.CurrentHit.ToString & "/" & m_searcher.HitCount.ToString
        Else
            txtSearch.BackColor = Color.Yellow
            m_searcher = Nothing
            lblCurrentHit.Text = "Passed EOD"
        End If
    End Sub

    Private Sub cmdEditSchema_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdEditSchema.Click
        ShRtfBox1.EditSchema()
    End Sub

    Public Sub SetHlEnabled(ByVal enabled As Boolean)
        ' Setting the opposite value first forces CheckedChanged to fire even if the box already
        ' shows the value, e.g. True when already True goes False then True, raising DisableHighl
        ' and then EnableHighl.
        cbEnableSchema.Checked = Not enabled
        cbEnableSchema.Checked = enabled
    End Sub

    Private Sub FulltextDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The schema dialog is hidden on every close, whatever the reason.
        Schema.Default.HideDialog()
        ' When the user closes it, the dialog is hidden instead of closed so the same instance can
        ' be shown again with its state.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub

    Private Sub ShRtfBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShRtfBox1.MouseWheel
        ' Saves the wheel zoom so that RebuildText can restore it.
        zoomFactor = ShRtfBox1.ZoomFactor
    End Sub

    Private Sub cbStayFixed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStayFixed.CheckedChanged
        m_stayFixed = cbStayFixed.Checked
    End Sub

End Class
