<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmYearOverview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmYearOverview))
        Me.lstTopCc = New IxsaLix.Controls.SipExtendedView()
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.btnExport = New LngSelect.LocalisedControls.Button()
        Me.btnSelAll = New LngSelect.LocalisedControls.Button()
        CType(Me.lstTopCc, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.lstTopCc.Size = New System.Drawing.Size(384, 600)
        Me.lstTopCc.SubTextEndColumn = 0
        Me.lstTopCc.SubTextHeight = 0
        Me.lstTopCc.SubTextMultiline = False
        Me.lstTopCc.SubTextPositionY = 0
        Me.lstTopCc.SubTextStartColumn = 0
        Me.lstTopCc.TabIndex = 0
        Me.lstTopCc.VariantRowMarking = False
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdOk.LngId = CType(0, Long)
        Me.cmdOk.Location = New System.Drawing.Point(211, 649)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(185, 25)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnExport.LngId = CType(0, Long)
        Me.btnExport.Location = New System.Drawing.Point(12, 649)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(185, 25)
        Me.btnExport.TabIndex = 2
        Me.btnExport.Text = "Excel export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnSelAll
        '
        Me.btnSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelAll.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnSelAll.LngId = CType(255, Long)
        Me.btnSelAll.Location = New System.Drawing.Point(211, 618)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(185, 25)
        Me.btnSelAll.TabIndex = 3
        Me.btnSelAll.Text = "Alle auswählen"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'frmYearOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(408, 686)
        Me.Controls.Add(Me.btnSelAll)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lstTopCc)
        Me.Name = "frmYearOverview"
        CType(Me.lstTopCc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstTopCc As IxsaLix.Controls.SipExtendedView
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents btnExport As LngSelect.LocalisedControls.Button
    Friend WithEvents btnSelAll As LngSelect.LocalisedControls.Button
End Class
