<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTopAppUserClass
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTopAppUserClass))
        Dim dataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.cmdSearch = New LngSelect.LocalisedControls.SipSimpleButton
        Me.cmdClose = New LngSelect.LocalisedControls.SipSimpleButton
        Me.smrtTxtBox = New IxsaLix.Controls.SmartTextBox
        Me.cmdAddToSrch = New LngSelect.LocalisedControls.SipSimpleButton
        Me.lstTopApp = New IxsaLix.Controls.SipExtendedView
        Me.DropDownListForSmartBox1 = New IxsaLix.Controls.DropDownListForSmartBox
        Me.cmdOpenApplicantClass = New LngSelect.LocalisedControls.SipSimpleButton
        Me.cmdDeslAll = New LngSelect.LocalisedControls.SipSimpleButton
        Me.btnHelp = New LngSelect.LocalisedControls.SipSimpleButton
        CType(Me.cmdSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAddToSrch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstTopApp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdOpenApplicantClass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdDeslAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSearch
        '
        Me.cmdSearch.AllowDrag = False
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdSearch.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.UserDefined
        Me.cmdSearch.ButtonText = "113"
        Me.cmdSearch.Checked = False
        Me.cmdSearch.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmdSearch.DrawEdge = True
        Me.cmdSearch.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.FixedMStat = IxsaLix.Controls.Constants.MouseState.Out
        Me.cmdSearch.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdSearch.GlowEnabled = False
        Me.cmdSearch.Image = Nothing
        Me.cmdSearch.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.cmdSearch.LngId = CType(113, Long)
        Me.cmdSearch.Location = New System.Drawing.Point(469, 12)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.PaintBorder = True
        Me.cmdSearch.ShowFocus = True
        Me.cmdSearch.Size = New System.Drawing.Size(99, 23)
        Me.cmdSearch.TabIndex = 5
        Me.cmdSearch.Text = "Search"
        Me.cmdSearch.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Middle_Center
        Me.cmdSearch.ToolTip = ""
        Me.cmdSearch.UseFixedBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.AllowDrag = False
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdClose.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.UserDefined
        Me.cmdClose.ButtonText = "1999"
        Me.cmdClose.Checked = False
        Me.cmdClose.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmdClose.DrawEdge = True
        Me.cmdClose.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.FixedMStat = IxsaLix.Controls.Constants.MouseState.Out
        Me.cmdClose.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdClose.GlowEnabled = False
        Me.cmdClose.Image = Nothing
        Me.cmdClose.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.cmdClose.LngId = CType(1999, Long)
        Me.cmdClose.Location = New System.Drawing.Point(436, 565)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.PaintBorder = True
        Me.cmdClose.ShowFocus = True
        Me.cmdClose.Size = New System.Drawing.Size(132, 23)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        Me.cmdClose.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Middle_Center
        Me.cmdClose.ToolTip = ""
        Me.cmdClose.UseFixedBackColor = False
        '
        'smrtTxtBox
        '
        Me.smrtTxtBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.smrtTxtBox.AutomatikScrollManagment = True
        Me.smrtTxtBox.AutoUpdateLinks = True
        Me.smrtTxtBox.BackColor = System.Drawing.SystemColors.Window
        Me.smrtTxtBox.BorderColor = System.Drawing.Color.Gray
        Me.smrtTxtBox.DetectUrls = True
        Me.smrtTxtBox.DrawBorder = True
        Me.smrtTxtBox.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.smrtTxtBox.HideSelection = False
        Me.smrtTxtBox.Location = New System.Drawing.Point(12, 12)
        Me.smrtTxtBox.Multiline = True
        Me.smrtTxtBox.Name = "smrtTxtBox"
        Me.smrtTxtBox.ReadOnly = False
        Me.smrtTxtBox.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.smrtTxtBox.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.smrtTxtBox.ScrollPosition = CType(0, Long)
        Me.smrtTxtBox.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.smrtTxtBox.SelectedText = ""
        Me.smrtTxtBox.SelectionBackColor = System.Drawing.Color.White
        Me.smrtTxtBox.SelectionColor = System.Drawing.Color.Black
        Me.smrtTxtBox.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.smrtTxtBox.SelectionLength = 0
        Me.smrtTxtBox.SelectionStart = 0
        Me.smrtTxtBox.SimpleSearchEnabled = False
        Me.smrtTxtBox.Size = New System.Drawing.Size(449, 23)
        Me.smrtTxtBox.TabIndex = 6
        Me.smrtTxtBox.TextBoxWhiteBorder = CType(3, Long)
        '
        'cmdAddToSrch
        '
        Me.cmdAddToSrch.AllowDrag = False
        Me.cmdAddToSrch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddToSrch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddToSrch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdAddToSrch.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.UserDefined
        Me.cmdAddToSrch.ButtonText = "2631"
        Me.cmdAddToSrch.Checked = False
        Me.cmdAddToSrch.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmdAddToSrch.DrawEdge = True
        Me.cmdAddToSrch.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdAddToSrch.FixedMStat = IxsaLix.Controls.Constants.MouseState.Out
        Me.cmdAddToSrch.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdAddToSrch.GlowEnabled = False
        Me.cmdAddToSrch.Image = Nothing
        Me.cmdAddToSrch.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.cmdAddToSrch.LngId = CType(2631, Long)
        Me.cmdAddToSrch.Location = New System.Drawing.Point(282, 565)
        Me.cmdAddToSrch.Name = "cmdAddToSrch"
        Me.cmdAddToSrch.PaintBorder = True
        Me.cmdAddToSrch.ShowFocus = True
        Me.cmdAddToSrch.Size = New System.Drawing.Size(148, 23)
        Me.cmdAddToSrch.TabIndex = 3
        Me.cmdAddToSrch.Text = "Add to search"
        Me.cmdAddToSrch.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Middle_Center
        Me.cmdAddToSrch.ToolTip = ""
        Me.cmdAddToSrch.UseFixedBackColor = False
        '
        'lstTopApp
        '
        Me.lstTopApp.AllowUserToAddRows = False
        Me.lstTopApp.AllowUserToDeleteRows = False
        Me.lstTopApp.AllowUserToResizeRows = False
        Me.lstTopApp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstTopApp.AutoResizeCols = True
        Me.lstTopApp.BackgroundColor = System.Drawing.Color.White
        Me.lstTopApp.BorderColor = System.Drawing.Color.Gray
        Me.lstTopApp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstTopApp.ColorGradientSelection = True
        Me.lstTopApp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        dataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstTopApp.DefaultCellStyle = dataGridViewCellStyle1
        Me.lstTopApp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstTopApp.GridColor = System.Drawing.Color.White
        Me.lstTopApp.Location = New System.Drawing.Point(12, 41)
        Me.lstTopApp.Name = "lstTopApp"
        Me.lstTopApp.ResizeColumn = -1
        Me.lstTopApp.RowHeadersVisible = False
        Me.lstTopApp.RowHeight = 20
        Me.lstTopApp.ScrollPosition = CType(0, Long)
        Me.lstTopApp.SelectedKeys = CType(resources.GetObject("lstTopApp.SelectedKeys"), System.Collections.ArrayList)
        Me.lstTopApp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstTopApp.ShowSubText = False
        Me.lstTopApp.Size = New System.Drawing.Size(556, 489)
        Me.lstTopApp.SubTextEndColumn = CType(0, Short)
        Me.lstTopApp.SubTextHeight = CType(0, Short)
        Me.lstTopApp.SubTextMultiline = False
        Me.lstTopApp.SubTextPositionY = CType(0, Short)
        Me.lstTopApp.SubTextStartColumn = CType(0, Short)
        Me.lstTopApp.TabIndex = 0
        Me.lstTopApp.VariantRowMarking = False
        '
        'DropDownListForSmartBox1
        '
        Me.DropDownListForSmartBox1.Name = "DropDownListForSmartBox1"
        Me.DropDownListForSmartBox1.ShowImageMargin = False
        Me.DropDownListForSmartBox1.Size = New System.Drawing.Size(36, 4)
        '
        'cmdOpenApplicantClass
        '
        Me.cmdOpenApplicantClass.AllowDrag = False
        Me.cmdOpenApplicantClass.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOpenApplicantClass.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenApplicantClass.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdOpenApplicantClass.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.UserDefined
        Me.cmdOpenApplicantClass.ButtonText = "2631"
        Me.cmdOpenApplicantClass.Checked = False
        Me.cmdOpenApplicantClass.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmdOpenApplicantClass.DrawEdge = True
        Me.cmdOpenApplicantClass.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenApplicantClass.FixedMStat = IxsaLix.Controls.Constants.MouseState.Out
        Me.cmdOpenApplicantClass.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdOpenApplicantClass.GlowEnabled = False
        Me.cmdOpenApplicantClass.Image = Nothing
        Me.cmdOpenApplicantClass.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.cmdOpenApplicantClass.LngId = CType(2734, Long)
        Me.cmdOpenApplicantClass.Location = New System.Drawing.Point(12, 565)
        Me.cmdOpenApplicantClass.Name = "cmdOpenApplicantClass"
        Me.cmdOpenApplicantClass.PaintBorder = True
        Me.cmdOpenApplicantClass.ShowFocus = True
        Me.cmdOpenApplicantClass.Size = New System.Drawing.Size(194, 23)
        Me.cmdOpenApplicantClass.TabIndex = 7
        Me.cmdOpenApplicantClass.Text = "Applicant classification"
        Me.cmdOpenApplicantClass.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Middle_Center
        Me.cmdOpenApplicantClass.ToolTip = ""
        Me.cmdOpenApplicantClass.UseFixedBackColor = False
        '
        'cmdDeslAll
        '
        Me.cmdDeslAll.AllowDrag = False
        Me.cmdDeslAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeslAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeslAll.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdDeslAll.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.UserDefined
        Me.cmdDeslAll.ButtonText = ""
        Me.cmdDeslAll.Checked = False
        Me.cmdDeslAll.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmdDeslAll.DrawEdge = True
        Me.cmdDeslAll.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdDeslAll.FixedMStat = IxsaLix.Controls.Constants.MouseState.Out
        Me.cmdDeslAll.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.cmdDeslAll.GlowEnabled = False
        Me.cmdDeslAll.Image = Nothing
        Me.cmdDeslAll.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.cmdDeslAll.LngId = CType(992, Long)
        Me.cmdDeslAll.Location = New System.Drawing.Point(436, 536)
        Me.cmdDeslAll.Name = "cmdDeslAll"
        Me.cmdDeslAll.PaintBorder = True
        Me.cmdDeslAll.ShowFocus = True
        Me.cmdDeslAll.Size = New System.Drawing.Size(132, 23)
        Me.cmdDeslAll.TabIndex = 8
        Me.cmdDeslAll.Text = "Deselect All"
        Me.cmdDeslAll.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Middle_Center
        Me.cmdDeslAll.ToolTip = ""
        Me.cmdDeslAll.UseFixedBackColor = False
        '
        'btnHelp
        '
        Me.btnHelp.AllowDrag = False
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnHelp.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.UserDefined
        Me.btnHelp.ButtonText = ""
        Me.btnHelp.Checked = False
        Me.btnHelp.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.btnHelp.DrawEdge = True
        Me.btnHelp.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.FixedMStat = IxsaLix.Controls.Constants.MouseState.Out
        Me.btnHelp.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.btnHelp.GlowEnabled = False
        Me.btnHelp.Image = Nothing
        Me.btnHelp.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.btnHelp.LngId = CType(0, Long)
        Me.btnHelp.Location = New System.Drawing.Point(12, 536)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.PaintBorder = True
        Me.btnHelp.ShowFocus = True
        Me.btnHelp.Size = New System.Drawing.Size(29, 23)
        Me.btnHelp.TabIndex = 9
        Me.btnHelp.Text = "?"
        Me.btnHelp.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Middle_Center
        Me.btnHelp.ToolTip = ""
        Me.btnHelp.UseFixedBackColor = False
        '
        'FormTopAppUserClass
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(580, 603)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.cmdDeslAll)
        Me.Controls.Add(Me.cmdOpenApplicantClass)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.smrtTxtBox)
        Me.Controls.Add(Me.cmdAddToSrch)
        Me.Controls.Add(Me.lstTopApp)
        Me.MinimumSize = New System.Drawing.Size(475, 326)
        Me.Name = "FormTopAppUserClass"
        CType(Me.cmdSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAddToSrch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstTopApp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdOpenApplicantClass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdDeslAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstTopApp As IxsaLix.Controls.SipExtendedView
    Friend WithEvents cmdAddToSrch As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmdClose As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents DropDownListForSmartBox1 As IxsaLix.Controls.DropDownListForSmartBox
    Friend WithEvents smrtTxtBox As IxsaLix.Controls.SmartTextBox
    Friend WithEvents cmdSearch As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmdOpenApplicantClass As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmdDeslAll As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnHelp As LngSelect.LocalisedControls.SipSimpleButton
End Class
