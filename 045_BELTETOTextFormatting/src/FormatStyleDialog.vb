''' <summary>
''' Edits the FormatStyle held in m_style through check boxes, colour text boxes and a font-size
''' spinner. Loading the form copies the style's flags, colours and height into the controls. OK
''' writes them back through SaveStyle and closes, while Cancel closes without writing. The colour
''' buttons change only the text boxes, so picked colours reach the style solely through SaveStyle.
''' </summary>
Public Class FormatStyleDialog

    Protected m_style As FormatStyle

    Public Sub New(ByVal style As FormatStyle)
        InitializeComponent()
        m_style = style
    End Sub

    Protected Sub LoadStyle()
        cbBold.Checked = m_style.Bold
        cbItalic.Checked = m_style.Italic
        cbStrikeout.Checked = m_style.StrikeOut
        cbUnderlined.Checked = m_style.Underlined

        txtForeColor.BackColor = m_style.ForeColor.WindowsColor
        txtForeColor.Text = m_style.ForeColor.ToString()
        txtBackColor.BackColor = m_style.BackColor.WindowsColor
        txtBackColor.Text = m_style.BackColor.ToString()

        ' The range is widened to include the stored height before Value is set, because
        ' NumericUpDown rejects a value outside its range: a height of 12 gives 12 to 60, and a
        ' height of 72 gives 18 to 72.
        nudFontSize.Minimum = Math.Min(m_style.Height, 18)
        nudFontSize.Maximum = Math.Max(m_style.Height, 60)
        nudFontSize.Value = m_style.Height

        nudFontSize.Value = m_style.Height
    End Sub

    Protected Sub SaveStyle()
        m_style.Bold = cbBold.Checked
        m_style.Italic = cbItalic.Checked
        m_style.StrikeOut = cbStrikeout.Checked
        m_style.Underlined = cbUnderlined.Checked

        ' Each colour is parsed in its own Try, so bad text in one box is reported but does not
        ' stop the other colour or the height from being saved.
        Try
            m_style.ForeColor.ColorCode = txtForeColor.Text
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
        Try
            m_style.BackColor.ColorCode = txtBackColor.Text
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try

        m_style.Height = Convert.ToInt32(nudFontSize.Value)
    End Sub

    Private Sub FormatStyleDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadStyle()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        SaveStyle()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing without calling SaveStyle leaves m_style as this dialog loaded it.
        Me.Close()
    End Sub

    Private Sub cmdChangeForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeForeColor.Click
        ' The picker works on a copy of the colour shown, so the style keeps its colour until
        ' SaveStyle applies the text on OK.
        Dim pick As New FormatColor(txtForeColor.BackColor.R, txtForeColor.BackColor.G, txtForeColor.BackColor.B)
        pick.ShowDialog()
        ' Refresh the text from the picked colour, because SaveStyle writes the text back and would
        ' otherwise overwrite the picked colour.
        txtForeColor.BackColor = pick.WindowsColor
        txtForeColor.Text = pick.ToString()
    End Sub

    Private Sub cmdChangeBgColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeBgColor.Click
        Dim pick As New FormatColor(txtBackColor.BackColor.R, txtBackColor.BackColor.G, txtBackColor.BackColor.B)
        ' The dialog result is not checked, so the picker's colour is shown even when the picker
        ' is dismissed.
        pick.ShowDialog()
        txtBackColor.BackColor = pick.WindowsColor
        txtBackColor.Text = pick.ToString()
    End Sub
End Class
