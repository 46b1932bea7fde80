<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInsertProxyInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInsertProxyInfo))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnOK = New IxsaLix.Controls.SipSimpleButton
        Me.txtPwd = New System.Windows.Forms.MaskedTextBox
        Me.cBxSve = New System.Windows.Forms.CheckBox
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Username"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Password"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(99, 55)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(198, 21)
        Me.txtUser.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(175, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "proxy authentication needed:"
        '
        'btnOK
        '
        Me.btnOK.AllowDrag = False
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOK.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.ButtonX
        Me.btnOK.ButtonText = "Ok"
        Me.btnOK.Checked = False
        Me.btnOK.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Generic
        Me.btnOK.DrawEdge = True
        Me.btnOK.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnOK.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.btnOK.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.GlowEnabled = False
        Me.btnOK.Image = Nothing
        Me.btnOK.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleRight
        Me.btnOK.Location = New System.Drawing.Point(99, 137)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.PaintBorder = True
        Me.btnOK.ShowFocus = True
        Me.btnOK.Size = New System.Drawing.Size(204, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "Ok"
        Me.btnOK.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.MiddleCenter
        Me.btnOK.ToolTip = ""
        Me.btnOK.UseFixedBackColor = False
        '
        'txtPwd
        '
        Me.txtPwd.Location = New System.Drawing.Point(99, 87)
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd.Size = New System.Drawing.Size(198, 21)
        Me.txtPwd.TabIndex = 2
        '
        'cBxSve
        '
        Me.cBxSve.AutoSize = True
        Me.cBxSve.Checked = True
        Me.cBxSve.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cBxSve.Location = New System.Drawing.Point(99, 114)
        Me.cBxSve.Name = "cBxSve"
        Me.cBxSve.Size = New System.Drawing.Size(137, 17)
        Me.cBxSve.TabIndex = 5
        Me.cBxSve.Text = "save authentication"
        Me.cBxSve.UseVisualStyleBackColor = True
        '
        'FormInsertProxyInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(317, 176)
        Me.Controls.Add(Me.cBxSve)
        Me.Controls.Add(Me.txtPwd)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormInsertProxyInfo"
        Me.Text = "Proxy Authentification"
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnOK As IxsaLix.Controls.SipSimpleButton
    Friend WithEvents txtPwd As System.Windows.Forms.MaskedTextBox
    Friend WithEvents cBxSve As System.Windows.Forms.CheckBox
End Class
