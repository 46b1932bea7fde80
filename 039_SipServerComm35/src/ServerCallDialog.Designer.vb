<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerCallDialog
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
    Me.lblProcNo = New System.Windows.Forms.Label
    Me.txtProcno = New System.Windows.Forms.TextBox
    Me.txtReqXML = New System.Windows.Forms.TextBox
    Me.lblReqXML = New System.Windows.Forms.Label
    Me.txtRetXML = New System.Windows.Forms.TextBox
    Me.lblRetXML = New System.Windows.Forms.Label
    Me.txtretCode = New System.Windows.Forms.TextBox
    Me.lblRetCode = New System.Windows.Forms.Label
    Me.lblRetTime = New System.Windows.Forms.Label
    Me.txtRetTime = New System.Windows.Forms.TextBox
    Me.cmdSend = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'lblProcNo
    '
    Me.lblProcNo.AutoSize = True
    Me.lblProcNo.Location = New System.Drawing.Point(6, 21)
    Me.lblProcNo.Name = "lblProcNo"
    Me.lblProcNo.Size = New System.Drawing.Size(43, 13)
    Me.lblProcNo.TabIndex = 0
    Me.lblProcNo.Text = "ProcNo"
    '
    'txtProcno
    '
    Me.txtProcno.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtProcno.Location = New System.Drawing.Point(84, 18)
    Me.txtProcno.Name = "txtProcno"
    Me.txtProcno.Size = New System.Drawing.Size(687, 20)
    Me.txtProcno.TabIndex = 1
    Me.txtProcno.Text = "0"
    '
    'txtReqXML
    '
    Me.txtReqXML.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtReqXML.Location = New System.Drawing.Point(84, 44)
    Me.txtReqXML.Multiline = True
    Me.txtReqXML.Name = "txtReqXML"
    Me.txtReqXML.Size = New System.Drawing.Size(687, 259)
    Me.txtReqXML.TabIndex = 2
    '
    'lblReqXML
    '
    Me.lblReqXML.AutoSize = True
    Me.lblReqXML.Location = New System.Drawing.Point(6, 47)
    Me.lblReqXML.Name = "lblReqXML"
    Me.lblReqXML.Size = New System.Drawing.Size(72, 13)
    Me.lblReqXML.TabIndex = 3
    Me.lblReqXML.Text = "Request-XML"
    '
    'txtRetXML
    '
    Me.txtRetXML.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtRetXML.Location = New System.Drawing.Point(84, 309)
    Me.txtRetXML.Multiline = True
    Me.txtRetXML.Name = "txtRetXML"
    Me.txtRetXML.Size = New System.Drawing.Size(687, 251)
    Me.txtRetXML.TabIndex = 4
    '
    'lblRetXML
    '
    Me.lblRetXML.AutoSize = True
    Me.lblRetXML.Location = New System.Drawing.Point(6, 312)
    Me.lblRetXML.Name = "lblRetXML"
    Me.lblRetXML.Size = New System.Drawing.Size(64, 13)
    Me.lblRetXML.TabIndex = 5
    Me.lblRetXML.Text = "Return-XML"
    '
    'txtretCode
    '
    Me.txtretCode.Location = New System.Drawing.Point(9, 360)
    Me.txtretCode.Name = "txtretCode"
    Me.txtretCode.Size = New System.Drawing.Size(69, 20)
    Me.txtretCode.TabIndex = 6
    '
    'lblRetCode
    '
    Me.lblRetCode.AutoSize = True
    Me.lblRetCode.Location = New System.Drawing.Point(6, 344)
    Me.lblRetCode.Name = "lblRetCode"
    Me.lblRetCode.Size = New System.Drawing.Size(64, 13)
    Me.lblRetCode.TabIndex = 7
    Me.lblRetCode.Text = "ReturnCode"
    '
    'lblRetTime
    '
    Me.lblRetTime.AutoSize = True
    Me.lblRetTime.Location = New System.Drawing.Point(6, 400)
    Me.lblRetTime.Name = "lblRetTime"
    Me.lblRetTime.Size = New System.Drawing.Size(52, 13)
    Me.lblRetTime.TabIndex = 9
    Me.lblRetTime.Text = "Time [ms]"
    '
    'txtRetTime
    '
    Me.txtRetTime.Location = New System.Drawing.Point(9, 416)
    Me.txtRetTime.Name = "txtRetTime"
    Me.txtRetTime.Size = New System.Drawing.Size(69, 20)
    Me.txtRetTime.TabIndex = 8
    '
    'cmdSend
    '
    Me.cmdSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdSend.Location = New System.Drawing.Point(579, 566)
    Me.cmdSend.Name = "cmdSend"
    Me.cmdSend.Size = New System.Drawing.Size(192, 26)
    Me.cmdSend.TabIndex = 10
    Me.cmdSend.Text = "Send Request"
    Me.cmdSend.UseVisualStyleBackColor = True
    '
    'ServerCallDialog
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(783, 604)
    Me.Controls.Add(Me.cmdSend)
    Me.Controls.Add(Me.lblRetTime)
    Me.Controls.Add(Me.txtRetTime)
    Me.Controls.Add(Me.lblRetCode)
    Me.Controls.Add(Me.txtretCode)
    Me.Controls.Add(Me.lblRetXML)
    Me.Controls.Add(Me.txtRetXML)
    Me.Controls.Add(Me.lblReqXML)
    Me.Controls.Add(Me.txtReqXML)
    Me.Controls.Add(Me.txtProcno)
    Me.Controls.Add(Me.lblProcNo)
    Me.Name = "ServerCallDialog"
    Me.Text = "ServerCallDialog"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lblProcNo As System.Windows.Forms.Label
  Friend WithEvents txtProcno As System.Windows.Forms.TextBox
  Friend WithEvents txtReqXML As System.Windows.Forms.TextBox
  Friend WithEvents lblReqXML As System.Windows.Forms.Label
  Friend WithEvents txtRetXML As System.Windows.Forms.TextBox
  Friend WithEvents lblRetXML As System.Windows.Forms.Label
  Friend WithEvents txtretCode As System.Windows.Forms.TextBox
  Friend WithEvents lblRetCode As System.Windows.Forms.Label
  Friend WithEvents lblRetTime As System.Windows.Forms.Label
  Friend WithEvents txtRetTime As System.Windows.Forms.TextBox
  Friend WithEvents cmdSend As System.Windows.Forms.Button
End Class
