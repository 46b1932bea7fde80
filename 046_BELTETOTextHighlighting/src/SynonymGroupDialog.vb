''' <summary>
''' Edits a synonym group through a dialog: the group's name, its underline, italic, bold and
''' strikeout flags and its fore and back colours are loaded into controls, and its synonyms go to
''' the list control. The colour buttons change only the text boxes, which hold the chosen colour in
''' their back colour. OK writes every control back into the same group object and returns
''' DialogResult.OK, while Cancel writes nothing. With the parameterless constructor, a group must
''' be assigned through SynonymGroup before OK is pressed.
''' </summary>
Public Class SynonymGroupDialog
    Inherits IxsaLix.Forms.SipSimpleForm

	Protected m_synonymGroup As SynonymGroup

	Public Sub New(ByVal syngrp As SynonymGroup)
		m_synonymGroup = syngrp
		InitializeComponent()
		Me.Translate()
		' Must follow InitializeComponent, since it writes to the controls that call creates.
		SetSyngroup(syngrp)
	End Sub

	Public Sub New()
		InitializeComponent()
		Me.Translate()
	End Sub

    Public Property SynonymGroup() As SynonymGroup
        Get
			Return m_synonymGroup
        End Get
        Set(ByVal Value As SynonymGroup)
            m_synonymGroup = Value
            SetSyngroup(Value)
        End Set
    End Property

	''' <summary>
	''' Reads the field, not its argument, so callers set m_synonymGroup first, as both the
	''' constructor and the setter do; with Nothing the controls keep their designer values.
	''' </summary>
	Protected Sub SetSyngroup(ByVal syngrp As SynonymGroup)
		If Not m_synonymGroup Is Nothing Then
			cbUnderlined.Checked = m_synonymGroup.Style.Underlined
			cbItalic.Checked = m_synonymGroup.Style.Italic
			cbStrikeout.Checked = m_synonymGroup.Style.StrikeOut
			cbBold.Checked = m_synonymGroup.Style.Bold

			txtSynGrpName.Text = m_synonymGroup.Name
			SynonymList1.Visible = True
			SynonymList1.List = m_synonymGroup


			txtBackColor.BackColor = m_synonymGroup.Style.BackColor.WindowsColor
			txtBackColor.Text = m_synonymGroup.Style.BackColor.ToString
			txtForeColor.BackColor = m_synonymGroup.Style.ForeColor.WindowsColor
			txtForeColor.Text = m_synonymGroup.Style.ForeColor.ToString
		End If
	End Sub

	''' <summary>
	''' The name, the four attributes and the colours shown are copied here. Assumes a group has
	''' been set.
	''' </summary>
	Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
		m_synonymGroup.Name = txtSynGrpName.Text
		m_synonymGroup.Style.Underlined = cbUnderlined.Checked
		m_synonymGroup.Style.Italic = cbItalic.Checked
		m_synonymGroup.Style.Bold = cbBold.CHecked
		m_synonymGroup.Style.StrikeOut = cbStrikeout.Checked
		' Only red, green and blue are read back from each box's back colour.
		m_synonymGroup.Style.ForeColor = New TextFormatting.FormatColor(txtForeColor.BackColor.R, txtForeColor.BackColor.G, txtForeColor.BackColor.B)
		m_synonymGroup.Style.BackColor = New TextFormatting.FormatColor(txtBackColor.BackColor.R, txtBackColor.BackColor.G, txtBackColor.BackColor.B)

		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub cmdChangeForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeForeColor.Click
        ' The picker works on a copy of the colour shown, so the group keeps its colour until OK.
        Dim pick As New TextFormatting.FormatColor(txtForeColor.BackColor.R, txtForeColor.BackColor.G, txtForeColor.BackColor.B)
        pick.ShowDialog()
        txtForeColor.BackColor = pick.WindowsColor
        txtForeColor.Text = pick.ToString

	End Sub

	Private Sub cmdChangeBgColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeBgColor.Click
        Dim pick As New TextFormatting.FormatColor(txtBackColor.BackColor.R, txtBackColor.BackColor.G, txtBackColor.BackColor.B)
        pick.ShowDialog()
        txtBackColor.BackColor = pick.WindowsColor
        txtBackColor.Text = pick.ToString
	End Sub

	Private Sub Translate()
		' Only the window title is localised here.
		Me.Text = LngSelect.LocalisationDb.GetLng(2470)
	End Sub

End Class
