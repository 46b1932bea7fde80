Namespace Classification
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTopClass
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTopClass))
        Me.cmbIpcLvl = New System.Windows.Forms.ComboBox()
        Me.cmbTop = New System.Windows.Forms.ComboBox()
        Me.btnSelAll = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.chkCummulated = New LngSelect.LocalisedControls.CheckBox()
        Me.cmdChange = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.chkUseLvl = New LngSelect.LocalisedControls.CheckBox()
        Me.cmdOk = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.lstClass = New IxsaLix.Controls.SipExtendedView()
        Me.lblLoading = New LngSelect.LocalisedControls.Label()
        Me.progressbar = New IxsaLix.Controls.SipProgressBar()
        CType(Me.btnSelAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdChange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstClass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbIpcLvl
        '
        Me.cmbIpcLvl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbIpcLvl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIpcLvl.FormattingEnabled = True
        Me.cmbIpcLvl.Location = New System.Drawing.Point(223, 500)
        Me.cmbIpcLvl.Name = "cmbIpcLvl"
        Me.cmbIpcLvl.Size = New System.Drawing.Size(207, 21)
        Me.cmbIpcLvl.TabIndex = 26
        '
        'cmbTop
        '
        Me.cmbTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTop.FormattingEnabled = True
        Me.cmbTop.Location = New System.Drawing.Point(223, 526)
        Me.cmbTop.Name = "cmbTop"
        Me.cmbTop.Size = New System.Drawing.Size(207, 21)
        Me.cmbTop.TabIndex = 30
        '
        'btnSelAll
        '
        Me.btnSelAll.AllowDrag = False
        Me.btnSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelAll.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSelAll.ButtonStyle = CType((IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.BUTTON_CUSTOM_STYLE Or IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.BUTTON_RECT), IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnSelAll.ButtonText = ""
        Me.btnSelAll.Checked = False
        Me.btnSelAll.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnSelAll.DrawEdge = True
        Me.btnSelAll.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnSelAll.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.btnSelAll.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnSelAll.GlowEnabled = False
        Me.btnSelAll.Image = Nothing
        Me.btnSelAll.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleCenter
        Me.btnSelAll.LngId = CType(255, Long)
        Me.btnSelAll.Location = New System.Drawing.Point(327, 553)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.PaintBorder = True
        Me.btnSelAll.ShowFocus = True
        Me.btnSelAll.Size = New System.Drawing.Size(103, 23)
        Me.btnSelAll.TabIndex = 2
        Me.btnSelAll.Text = "Alle auswählen"
        Me.btnSelAll.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.MiddleCenter
        Me.btnSelAll.ToolTip = ""
        Me.btnSelAll.UseFixedBackColor = False
        '
        'chkCummulated
        '
        Me.chkCummulated.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkCummulated.AutoSize = True
        Me.chkCummulated.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkCummulated.LngId = CType(2803, Long)
        Me.chkCummulated.Location = New System.Drawing.Point(12, 562)
        Me.chkCummulated.Name = "chkCummulated"
        Me.chkCummulated.Size = New System.Drawing.Size(15, 14)
        Me.chkCummulated.TabIndex = 29
        Me.chkCummulated.UseVisualStyleBackColor = True
        '
        'cmdChange
        '
        Me.cmdChange.AllowDrag = False
        Me.cmdChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdChange.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdChange.ButtonStyle = CType((IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.BUTTON_CUSTOM_STYLE Or IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.BUTTON_RECT), IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.cmdChange.ButtonText = ""
        Me.cmdChange.Checked = False
        Me.cmdChange.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.cmdChange.DrawEdge = True
        Me.cmdChange.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdChange.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.cmdChange.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdChange.GlowEnabled = False
        Me.cmdChange.Image = Nothing
        Me.cmdChange.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleCenter
        Me.cmdChange.LngId = CType(1548, Long)
        Me.cmdChange.Location = New System.Drawing.Point(436, 500)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.PaintBorder = True
        Me.cmdChange.ShowFocus = True
        Me.cmdChange.Size = New System.Drawing.Size(86, 47)
        Me.cmdChange.TabIndex = 28
        Me.cmdChange.Text = "Übernehmen"
        Me.cmdChange.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.MiddleCenter
        Me.cmdChange.ToolTip = ""
        Me.cmdChange.UseFixedBackColor = False
        '
        'chkUseLvl
        '
        Me.chkUseLvl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseLvl.AutoSize = True
        Me.chkUseLvl.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkUseLvl.LngId = CType(2796, Long)
        Me.chkUseLvl.Location = New System.Drawing.Point(12, 503)
        Me.chkUseLvl.Name = "chkUseLvl"
        Me.chkUseLvl.Size = New System.Drawing.Size(15, 14)
        Me.chkUseLvl.TabIndex = 27
        Me.chkUseLvl.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.AllowDrag = False
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdOk.ButtonStyle = CType((IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.BUTTON_CUSTOM_STYLE Or IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.BUTTON_RECT), IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.cmdOk.ButtonText = ""
        Me.cmdOk.Checked = False
        Me.cmdOk.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.cmdOk.DrawEdge = True
        Me.cmdOk.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdOk.GlowEnabled = False
        Me.cmdOk.Image = Nothing
        Me.cmdOk.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleCenter
        Me.cmdOk.LngId = CType(0, Long)
        Me.cmdOk.Location = New System.Drawing.Point(438, 553)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.PaintBorder = True
        Me.cmdOk.ShowFocus = True
        Me.cmdOk.Size = New System.Drawing.Size(84, 23)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "OK"
        Me.cmdOk.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.MiddleCenter
        Me.cmdOk.ToolTip = ""
        Me.cmdOk.UseFixedBackColor = False
        '
        'lstClass
        '
        Me.lstClass.AllowUserToAddRows = False
        Me.lstClass.AllowUserToDeleteRows = False
        Me.lstClass.AllowUserToResizeRows = False
        Me.lstClass.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstClass.AutoResizeCols = True
        Me.lstClass.BackgroundColor = System.Drawing.Color.White
        Me.lstClass.BorderColor = System.Drawing.Color.Gray
        Me.lstClass.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstClass.ColorGradientSelection = True
        Me.lstClass.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstClass.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstClass.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstClass.GridColor = System.Drawing.Color.White
        Me.lstClass.Location = New System.Drawing.Point(12, 12)
        Me.lstClass.Name = "lstClass"
        Me.lstClass.ResizeColumn = -1
        Me.lstClass.RowHeadersVisible = False
        Me.lstClass.RowHeight = 20
        Me.lstClass.ScrollPosition = 0
        Me.lstClass.SelectedKeys = CType(resources.GetObject("lstClass.SelectedKeys"), System.Collections.ArrayList)
        Me.lstClass.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstClass.ShowSubText = False
        Me.lstClass.Size = New System.Drawing.Size(510, 482)
        Me.lstClass.SubTextEndColumn = 0
        Me.lstClass.SubTextHeight = 0
        Me.lstClass.SubTextMultiline = False
        Me.lstClass.SubTextPositionY = 0
        Me.lstClass.SubTextStartColumn = 0
        Me.lstClass.TabIndex = 0
        Me.lstClass.VariantRowMarking = False
        '
        'lblLoading
        '
        Me.lblLoading.AutoSize = True
        Me.lblLoading.BackColor = System.Drawing.Color.White
        Me.lblLoading.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoading.LngId = CType(2358, Long)
        Me.lblLoading.Location = New System.Drawing.Point(366, 39)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(156, 25)
        Me.lblLoading.TabIndex = 31
        Me.lblLoading.Text = "Lade Daten .."
        Me.lblLoading.Visible = False
        '
        'progressbar
        '
        Me.progressbar.GrayPercent = 100
        Me.progressbar.GreenPercent = 50
        Me.progressbar.Location = New System.Drawing.Point(219, 12)
        Me.progressbar.Name = "progressbar"
        Me.progressbar.OneStepTimeMS = 0
        Me.progressbar.RedPercent = 0
        Me.progressbar.Size = New System.Drawing.Size(303, 24)
        Me.progressbar.TabIndex = 32
        Me.progressbar.Visible = False
        '
        'FormTopClass
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(534, 588)
        Me.Controls.Add(Me.progressbar)
        Me.Controls.Add(Me.lblLoading)
        Me.Controls.Add(Me.cmbTop)
        Me.Controls.Add(Me.btnSelAll)
        Me.Controls.Add(Me.chkCummulated)
        Me.Controls.Add(Me.cmdChange)
        Me.Controls.Add(Me.chkUseLvl)
        Me.Controls.Add(Me.cmbIpcLvl)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lstClass)
        Me.Name = "FormTopClass"
        CType(Me.btnSelAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdChange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstClass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstClass As IxsaLix.Controls.SipExtendedView
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmdChange As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents chkUseLvl As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmbIpcLvl As System.Windows.Forms.ComboBox
    Friend WithEvents chkCummulated As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents btnSelAll As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmbTop As System.Windows.Forms.ComboBox
    Friend WithEvents lblLoading As LngSelect.LocalisedControls.Label
    Friend WithEvents progressbar As IxsaLix.Controls.SipProgressBar
End Class
End Namespace
