<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormModifyPatentLink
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormModifyPatentLink))
        Me.cmdOK = New LngSelect.LocalisedControls.Button()
        Me.cmdCancel = New LngSelect.LocalisedControls.Button()
        Me.txtPatentNumber = New System.Windows.Forms.TextBox()
        Me.lblPatentNumber = New LngSelect.LocalisedControls.Label()
        Me.cbxZenvaTec = New LngSelect.LocalisedControls.CheckBox()
        Me.lblInfo = New LngSelect.LocalisedControls.Label()
        Me.txtInfo = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Enabled = False
        Me.cmdOK.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdOK.LngId = 1981
        Me.cmdOK.Location = New System.Drawing.Point(282, 252)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(87, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdCancel.LngId = 1978
        Me.cmdCancel.Location = New System.Drawing.Point(375, 252)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(87, 23)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtPatentNumber
        '
        Me.txtPatentNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPatentNumber.Location = New System.Drawing.Point(12, 26)
        Me.txtPatentNumber.Name = "txtPatentNumber"
        Me.txtPatentNumber.Size = New System.Drawing.Size(450, 21)
        Me.txtPatentNumber.TabIndex = 1
        '
        'lblPatentNumber
        '
        Me.lblPatentNumber.AutoSize = True
        Me.lblPatentNumber.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblPatentNumber.LngId = 2424
        Me.lblPatentNumber.Location = New System.Drawing.Point(12, 9)
        Me.lblPatentNumber.Name = "lblPatentNumber"
        Me.lblPatentNumber.Size = New System.Drawing.Size(101, 14)
        Me.lblPatentNumber.TabIndex = 4
        Me.lblPatentNumber.Text = "Patent number"
        '
        'cbxZenvaTec
        '
        Me.cbxZenvaTec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxZenvaTec.AutoSize = True
        Me.cbxZenvaTec.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cbxZenvaTec.LngId = 159
        Me.cbxZenvaTec.Location = New System.Drawing.Point(15, 255)
        Me.cbxZenvaTec.Name = "cbxZenvaTec"
        Me.cbxZenvaTec.Size = New System.Drawing.Size(108, 18)
        Me.cbxZenvaTec.TabIndex = 2
        Me.cbxZenvaTec.Text = "Patent family"
        Me.cbxZenvaTec.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblInfo.LngId = 5093
        Me.lblInfo.Location = New System.Drawing.Point(12, 50)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(0, 14)
        Me.lblInfo.TabIndex = 5
        '
        'txtInfo
        '
        Me.txtInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInfo.Location = New System.Drawing.Point(12, 67)
        Me.txtInfo.MaxLength = 7999
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInfo.Size = New System.Drawing.Size(450, 179)
        Me.txtInfo.TabIndex = 6
        '
        'FormModifyPatentLink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(474, 287)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cbxZenvaTec)
        Me.Controls.Add(Me.lblPatentNumber)
        Me.Controls.Add(Me.txtPatentNumber)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(362, 247)
        Me.Name = "FormModifyPatentLink"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Modify Patent Link"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents txtPatentNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblPatentNumber As LngSelect.LocalisedControls.Label
    Friend WithEvents cbxZenvaTec As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents lblInfo As LngSelect.LocalisedControls.Label
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
End Class
