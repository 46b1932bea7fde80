Imports BELTETO.TextFormatting

''' <summary>
''' 045: a text with format sections written as RTF (read back by a RichTextBox, as the viewers
''' do), and the style dialog.
''' </summary>
Public Class TextFormattingTests

    <Fact>
    Public Sub FormattedTextGivesRtfWithTheStylesOfItsSections()
        ' The braces are literal text, and the RTF must escape them as \{ and \}.
        Dim ft As New FormattedText("Hello big {world}")
        Dim sec As New FormatSection()
        ' Start 6 with length 3 covers "big" in "Hello big {world}".
        sec.Start = 6
        sec.Lenght = 3
        sec.Style.Bold = True
        sec.Style.ForeColor = New FormatColor("#FF0000")
        ft.AddSection(sec)

        Dim rtf As String = ft.GetRtf()
        ' Bold and the red colour are switched on just before "big" and reset with \cf0 and \b0
        ' after it. Of the two spaces that follow, the first ends the control word and the second
        ' is text.
        Assert.Contains("Hello \cf3\b big\cf0\b0  \{world\}", rtf)

        Using rtb As New RichTextBox()
            rtb.Rtf = rtf
            ' The text read back is compared with trailing whitespace removed.
            Assert.Equal("Hello big {world}", rtb.Text.TrimEnd())
            rtb.Select(6, 3)
            Assert.True(rtb.SelectionFont.Bold)
            Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), rtb.SelectionColor.ToArgb())
            ' Positions 10 to 14 are "{worl", which lie after the section and are therefore not
            ' bold.
            rtb.Select(10, 5)
            Assert.False(rtb.SelectionFont.Bold)
        End Using
    End Sub

    <Fact>
    Public Sub WeakerSectionTakesOverAgainWhenTheStrongerInsideItEnds()
        Dim ft As New FormattedText("aaa bbb ccc")
        Dim outer As New FormatSection()
        outer.Start = 0
        outer.Lenght = 11
        outer.Style.Italic = True
        outer.Priority = 1
        Dim inner As New FormatSection()
        inner.Start = 4
        inner.Lenght = 3
        inner.Style.Bold = True
        inner.Style.FontName = "Courier New"
        ' Inner has the higher Priority, 5 against 1, and outer covers all 11 characters.
        inner.Priority = 5
        ft.AddSection(outer)
        ft.AddSection(inner)

        Dim rtf As String = ft.GetRtf()
        ' The inner font is the second of the font table, so it is \f1.
        Assert.Contains("{\f1\fnil\fcharset0 Courier New;}", rtf)
        ' Inside "bbb" the stronger inner style applies: Courier \f1, bold on, and italic switched
        ' off with \i0. When it ends, \f0\i\b0 brings back the outer italic and the default font,
        ' and the final \i0 closes the outer section.
        Assert.Contains("\i aaa \f1\i0\b bbb\f0\i\b0  ccc\i0 ", rtf)
    End Sub

    <Fact>
    Public Sub StyleDialogShowsTheStyleAndSavesItOnOk()
        Dim style As New FormatStyle()
        style.Bold = True
        Using dlg As New FormatStyleDialog(style)
            ' Show creates the dialog's controls and fills them from the style, which the checks
            ' below read.
            dlg.Show()
            Assert.True(CType(Find(dlg, "cbBold"), CheckBox).Checked)
            ' A foreground colour that was never set shows as "#000000".
            Assert.Equal("#000000", Find(dlg, "txtForeColor").Text)

            CType(Find(dlg, "cbItalic"), CheckBox).Checked = True
            CType(Find(dlg, "nudFontSize"), NumericUpDown).Value = 24
            Find(dlg, "txtBackColor").Text = "#FFFF00"
            ' An unreadable colour is reported and leaves the colour as it was.
            Find(dlg, "txtForeColor").Text = "no colour"
            ' OK writes the dialog values into the style object that was passed in, so the asserts
            ' after the Using block see them even though the dialog is disposed.
            CType(Find(dlg, "cmdOk"), Button).PerformClick()
        End Using

        Assert.True(style.Italic)
        ' The font size field is stored in Height.
        Assert.Equal(24, style.Height)
        Assert.Equal("#FFFF00", style.BackColor.ColorCode)
        Assert.Equal("#000000", style.ForeColor.ColorCode)
    End Sub

End Class
