<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CountriesOverviewForm
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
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

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CountriesOverviewForm))
    Me.lstTopCc = New IxsaLix.Controls.SipExtendedView()
    Me.btnOk = New IxsaLix.Controls.SipSimpleButton()
    Me.btnSelAll = New LngSelect.LocalisedControls.SipSimpleButton()
    CType(Me.lstTopCc, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnSelAll, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lstTopCc
    '
    Me.lstTopCc.AllowUserToAddRows = False
    Me.lstTopCc.AllowUserToDeleteRows = False
    Me.lstTopCc.AllowUserToResizeRows = False
    Me.lstTopCc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lstTopCc.AutoResizeCols = True
    Me.lstTopCc.BackgroundColor = System.Drawing.Color.White
    Me.lstTopCc.BorderColor = System.Drawing.Color.Gray
    Me.lstTopCc.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.lstTopCc.ColorGradientSelection = True
    Me.lstTopCc.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
    DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.lstTopCc.DefaultCellStyle = DataGridViewCellStyle1
    Me.lstTopCc.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
    Me.lstTopCc.GridColor = System.Drawing.Color.White
    Me.lstTopCc.Location = New System.Drawing.Point(12, 12)
    Me.lstTopCc.Name = "lstTopCc"
    Me.lstTopCc.ResizeColumn = -1
    Me.lstTopCc.RowHeadersVisible = False
    Me.lstTopCc.RowHeight = 20
    Me.lstTopCc.ScrollPosition = 0
    Me.lstTopCc.SelectedKeys = CType(resources.GetObject("lstTopCc.SelectedKeys"), System.Collections.ArrayList)
    Me.lstTopCc.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.lstTopCc.ShowSubText = False
    Me.lstTopCc.Size = New System.Drawing.Size(384, 568)
    Me.lstTopCc.SubTextEndColumn = 0
    Me.lstTopCc.SubTextHeight = 0
    Me.lstTopCc.SubTextMultiline = False
    Me.lstTopCc.SubTextPositionY = 0
    Me.lstTopCc.SubTextStartColumn = 0
    Me.lstTopCc.TabIndex = 0
    Me.lstTopCc.VariantRowMarking = False
    '
    'btnOk
    '
    Me.btnOk.AllowDrag = False
    Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOk.BackColor = System.Drawing.SystemColors.Control
    Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
    Me.btnOk.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Rectangular Or IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Transparent
    Me.btnOk.ButtonText = ""
    Me.btnOk.Checked = False
    Me.btnOk.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.System
    Me.btnOk.DrawEdge = True
    Me.btnOk.FixedBackColor = System.Drawing.SystemColors.Control
    Me.btnOk.FixedMStat = IxsaLix.Controls.Constants.MouseState.Up
    Me.btnOk.Font = New System.Drawing.Font("Verdana", 8.0!)
    Me.btnOk.GlowEnabled = False
    Me.btnOk.Image = Nothing
    Me.btnOk.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.LeftTop
    Me.btnOk.Location = New System.Drawing.Point(208, 586)
    Me.btnOk.Name = "btnOk"
    Me.btnOk.PaintBorder = True
    Me.btnOk.ShowFocus = True
    Me.btnOk.Size = New System.Drawing.Size(188, 25)
    Me.btnOk.TabIndex = 1
    Me.btnOk.Text = "Ok"
    Me.btnOk.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.MiddleCenter
    Me.btnOk.ToolTip = ""
    Me.btnOk.UseFixedBackColor = False
    '
    'btnSelAll
    '
    Me.btnSelAll.AllowDrag = False
    Me.btnSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSelAll.BackColor = System.Drawing.SystemColors.Control
    Me.btnSelAll.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
    Me.btnSelAll.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Rectangular Or IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Transparent
    Me.btnSelAll.ButtonText = ""
    Me.btnSelAll.Checked = False
    Me.btnSelAll.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.System
    Me.btnSelAll.DrawEdge = True
    Me.btnSelAll.FixedBackColor = System.Drawing.SystemColors.Control
    Me.btnSelAll.FixedMStat = IxsaLix.Controls.Constants.MouseState.Up
    Me.btnSelAll.Font = New System.Drawing.Font("Verdana", 8.25!)
    Me.btnSelAll.GlowEnabled = False
    Me.btnSelAll.Image = Nothing
    Me.btnSelAll.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.LeftTop
    Me.btnSelAll.LngId = CType(255, Long)
    Me.btnSelAll.Location = New System.Drawing.Point(14, 586)
    Me.btnSelAll.Name = "btnSelAll"
    Me.btnSelAll.PaintBorder = True
    Me.btnSelAll.ShowFocus = True
    Me.btnSelAll.Size = New System.Drawing.Size(188, 25)
    Me.btnSelAll.TabIndex = 3
    Me.btnSelAll.Text = "Select all"
    Me.btnSelAll.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.MiddleCenter
    Me.btnSelAll.ToolTip = ""
    Me.btnSelAll.UseFixedBackColor = False
    '
    'CountriesOverviewForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(408, 623)
    Me.Controls.Add(Me.btnSelAll)
    Me.Controls.Add(Me.btnOk)
    Me.Controls.Add(Me.lstTopCc)
    Me.Name = "CountriesOverviewForm"
    Me.Text = "2777"
    CType(Me.lstTopCc, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnSelAll, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents lstTopCc As IxsaLix.Controls.SipExtendedView
  Friend WithEvents btnOk As IxsaLix.Controls.SipSimpleButton
  Friend WithEvents btnSelAll As LngSelect.LocalisedControls.SipSimpleButton
End Class
