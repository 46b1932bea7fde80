<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormatStyleDialog
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.gbColor = New LngSelect.LocalisedControls.GroupBox()
    Me.cmdChangeBgColor = New LngSelect.LocalisedControls.Button()
    Me.cmdChangeForeColor = New LngSelect.LocalisedControls.Button()
    Me.txtBackColor = New System.Windows.Forms.TextBox()
    Me.txtForeColor = New System.Windows.Forms.TextBox()
    Me.txtBackColor_caption = New LngSelect.LocalisedControls.Label()
    Me.txtForeColor_caption = New LngSelect.LocalisedControls.Label()
    Me.cbUnderlined = New LngSelect.LocalisedControls.CheckBox()
    Me.cbStrikeout = New LngSelect.LocalisedControls.CheckBox()
    Me.cbBold = New LngSelect.LocalisedControls.CheckBox()
    Me.cbItalic = New LngSelect.LocalisedControls.CheckBox()
    Me.gbAttributes = New LngSelect.LocalisedControls.GroupBox()
    Me.gbSize = New LngSelect.LocalisedControls.GroupBox()
    Me.nudFontSize = New System.Windows.Forms.NumericUpDown()
    Me.cmdOk = New LngSelect.LocalisedControls.Button()
    Me.cmdCancel = New LngSelect.LocalisedControls.Button()
    Me.gbColor.SuspendLayout
    Me.gbAttributes.SuspendLayout
    Me.gbSize.SuspendLayout
    CType(Me.nudFontSize,System.ComponentModel.ISupportInitialize).BeginInit
    Me.SuspendLayout
    '
    'gbColor
    '
    Me.gbColor.Controls.Add(Me.cmdChangeBgColor)
    Me.gbColor.Controls.Add(Me.cmdChangeForeColor)
    Me.gbColor.Controls.Add(Me.txtBackColor)
    Me.gbColor.Controls.Add(Me.txtForeColor)
    Me.gbColor.Controls.Add(Me.txtBackColor_caption)
    Me.gbColor.Controls.Add(Me.txtForeColor_caption)
    Me.gbColor.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.gbColor.LngId = 2467L
    Me.gbColor.Location = New System.Drawing.Point(14, 12)
    Me.gbColor.Name = "gbColor"
    Me.gbColor.Size = New System.Drawing.Size(257, 76)
    Me.gbColor.TabIndex = 0
    Me.gbColor.TabStop = false
    Me.gbColor.Text = "Farbe"
    '
    'cmdChangeBgColor
    '
    Me.cmdChangeBgColor.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cmdChangeBgColor.LngId = 158L
    Me.cmdChangeBgColor.Location = New System.Drawing.Point(209, 42)
    Me.cmdChangeBgColor.Name = "cmdChangeBgColor"
    Me.cmdChangeBgColor.Size = New System.Drawing.Size(41, 20)
    Me.cmdChangeBgColor.TabIndex = 5
    Me.cmdChangeBgColor.Text = "..."
    Me.cmdChangeBgColor.UseVisualStyleBackColor = true
    '
    'cmdChangeForeColor
    '
    Me.cmdChangeForeColor.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cmdChangeForeColor.LngId = 158L
    Me.cmdChangeForeColor.Location = New System.Drawing.Point(209, 16)
    Me.cmdChangeForeColor.Name = "cmdChangeForeColor"
    Me.cmdChangeForeColor.Size = New System.Drawing.Size(41, 20)
    Me.cmdChangeForeColor.TabIndex = 4
    Me.cmdChangeForeColor.Text = "..."
    Me.cmdChangeForeColor.UseVisualStyleBackColor = true
    '
    'txtBackColor
    '
    Me.txtBackColor.Location = New System.Drawing.Point(86, 42)
    Me.txtBackColor.Name = "txtBackColor"
    Me.txtBackColor.Size = New System.Drawing.Size(116, 21)
    Me.txtBackColor.TabIndex = 3
    '
    'txtForeColor
    '
    Me.txtForeColor.Location = New System.Drawing.Point(87, 16)
    Me.txtForeColor.Name = "txtForeColor"
    Me.txtForeColor.Size = New System.Drawing.Size(116, 21)
    Me.txtForeColor.TabIndex = 2
    '
    'txtBackColor_caption
    '
    Me.txtBackColor_caption.AutoSize = true
    Me.txtBackColor_caption.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.txtBackColor_caption.LngId = 2469L
    Me.txtBackColor_caption.Location = New System.Drawing.Point(7, 45)
    Me.txtBackColor_caption.Name = "txtBackColor_caption"
    Me.txtBackColor_caption.Size = New System.Drawing.Size(74, 13)
    Me.txtBackColor_caption.TabIndex = 1
    Me.txtBackColor_caption.Text = "Hintergrund"
    '
    'txtForeColor_caption
    '
    Me.txtForeColor_caption.AutoSize = true
    Me.txtForeColor_caption.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.txtForeColor_caption.LngId = 0L
    Me.txtForeColor_caption.Location = New System.Drawing.Point(7, 19)
    Me.txtForeColor_caption.Name = "txtForeColor_caption"
    Me.txtForeColor_caption.Size = New System.Drawing.Size(44, 13)
    Me.txtForeColor_caption.TabIndex = 0
    Me.txtForeColor_caption.Text = "Schrift"
    '
    'cbUnderlined
    '
    Me.cbUnderlined.AutoSize = true
    Me.cbUnderlined.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cbUnderlined.LngId = 2454L
    Me.cbUnderlined.Location = New System.Drawing.Point(78, 18)
    Me.cbUnderlined.Name = "cbUnderlined"
    Me.cbUnderlined.Size = New System.Drawing.Size(102, 17)
    Me.cbUnderlined.TabIndex = 1
    Me.cbUnderlined.Text = "Unterstrichen"
    Me.cbUnderlined.UseVisualStyleBackColor = true
    '
    'cbStrikeout
    '
    Me.cbStrikeout.AutoSize = true
    Me.cbStrikeout.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cbStrikeout.LngId = 0L
    Me.cbStrikeout.Location = New System.Drawing.Point(78, 44)
    Me.cbStrikeout.Name = "cbStrikeout"
    Me.cbStrikeout.Size = New System.Drawing.Size(123, 17)
    Me.cbStrikeout.TabIndex = 2
    Me.cbStrikeout.Text = "Durchgestruchen"
    Me.cbStrikeout.UseVisualStyleBackColor = true
    '
    'cbBold
    '
    Me.cbBold.AutoSize = true
    Me.cbBold.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cbBold.LngId = 1510L
    Me.cbBold.Location = New System.Drawing.Point(7, 18)
    Me.cbBold.Name = "cbBold"
    Me.cbBold.Size = New System.Drawing.Size(47, 17)
    Me.cbBold.TabIndex = 3
    Me.cbBold.Text = "Fett"
    Me.cbBold.UseVisualStyleBackColor = true
    '
    'cbItalic
    '
    Me.cbItalic.AutoSize = true
    Me.cbItalic.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cbItalic.LngId = 2455L
    Me.cbItalic.Location = New System.Drawing.Point(7, 44)
    Me.cbItalic.Name = "cbItalic"
    Me.cbItalic.Size = New System.Drawing.Size(62, 17)
    Me.cbItalic.TabIndex = 4
    Me.cbItalic.Text = "Kursiv"
    Me.cbItalic.UseVisualStyleBackColor = true
    '
    'gbAttributes
    '
    Me.gbAttributes.Controls.Add(Me.cbUnderlined)
    Me.gbAttributes.Controls.Add(Me.cbItalic)
    Me.gbAttributes.Controls.Add(Me.cbStrikeout)
    Me.gbAttributes.Controls.Add(Me.cbBold)
    Me.gbAttributes.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.gbAttributes.LngId = 2453L
    Me.gbAttributes.Location = New System.Drawing.Point(14, 94)
    Me.gbAttributes.Name = "gbAttributes"
    Me.gbAttributes.Size = New System.Drawing.Size(257, 76)
    Me.gbAttributes.TabIndex = 5
    Me.gbAttributes.TabStop = false
    Me.gbAttributes.Text = "Eigenschaften"
    '
    'gbSize
    '
    Me.gbSize.Controls.Add(Me.nudFontSize)
    Me.gbSize.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.gbSize.LngId = 0L
    Me.gbSize.Location = New System.Drawing.Point(278, 12)
    Me.gbSize.Name = "gbSize"
    Me.gbSize.Size = New System.Drawing.Size(188, 158)
    Me.gbSize.TabIndex = 6
    Me.gbSize.TabStop = false
    Me.gbSize.Text = "Größe"
    '
    'nudFontSize
    '
    Me.nudFontSize.Location = New System.Drawing.Point(7, 19)
    Me.nudFontSize.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
    Me.nudFontSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
    Me.nudFontSize.Name = "nudFontSize"
    Me.nudFontSize.Size = New System.Drawing.Size(174, 21)
    Me.nudFontSize.TabIndex = 0
    Me.nudFontSize.Value = New Decimal(New Integer() {10, 0, 0, 0})
    '
    'cmdOk
    '
    Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cmdOk.LngId = 122L
    Me.cmdOk.Location = New System.Drawing.Point(225, 176)
    Me.cmdOk.Name = "cmdOk"
    Me.cmdOk.Size = New System.Drawing.Size(113, 23)
    Me.cmdOk.TabIndex = 7
    Me.cmdOk.Text = "OK"
    Me.cmdOk.UseVisualStyleBackColor = true
    '
    'cmdCancel
    '
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.cmdCancel.LngId = 24L
    Me.cmdCancel.Location = New System.Drawing.Point(344, 176)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(122, 23)
    Me.cmdCancel.TabIndex = 8
    Me.cmdCancel.Text = "Abbrechen"
    Me.cmdCancel.UseVisualStyleBackColor = true
    '
    'FormatStyleDialog
    '
    Me.AcceptButton = Me.cmdOk
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 13!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(476, 209)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdOk)
    Me.Controls.Add(Me.gbSize)
    Me.Controls.Add(Me.gbAttributes)
    Me.Controls.Add(Me.gbColor)
    Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.Name = "FormatStyleDialog"
    Me.Text = "FormatStyleDialog"
    Me.gbColor.ResumeLayout(false)
    Me.gbColor.PerformLayout
    Me.gbAttributes.ResumeLayout(false)
    Me.gbAttributes.PerformLayout
    Me.gbSize.ResumeLayout(false)
    CType(Me.nudFontSize,System.ComponentModel.ISupportInitialize).EndInit
    Me.ResumeLayout(false)

End Sub
    Friend WithEvents gbColor As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents txtBackColor As System.Windows.Forms.TextBox
    Friend WithEvents txtForeColor As System.Windows.Forms.TextBox
    Friend WithEvents txtBackColor_caption As LngSelect.LocalisedControls.Label
    Friend WithEvents txtForeColor_caption As LngSelect.LocalisedControls.Label
    Friend WithEvents cbUnderlined As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbStrikeout As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbBold As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbItalic As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents gbAttributes As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents gbSize As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents nudFontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdChangeBgColor As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdChangeForeColor As LngSelect.LocalisedControls.Button
End Class
