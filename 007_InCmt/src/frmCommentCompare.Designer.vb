<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommentCompare
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDoc = New System.Windows.Forms.Label()
        Me.lblLcl = New System.Windows.Forms.Label()
        Me.txtLcl = New System.Windows.Forms.TextBox()
        Me.lblSvr = New System.Windows.Forms.Label()
        Me.txtSvr = New System.Windows.Forms.TextBox()
        Me.lblNew = New System.Windows.Forms.Label()
        Me.txtNew = New System.Windows.Forms.TextBox()
        Me.btnTakeLcl = New System.Windows.Forms.Button()
        Me.btnTakeSvr = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnLater = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDoc
        '
        Me.lblDoc.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblDoc.Location = New System.Drawing.Point(12, 9)
        Me.lblDoc.Name = "lblDoc"
        Me.lblDoc.Size = New System.Drawing.Size(460, 32)
        '
        'lblLcl
        '
        Me.lblLcl.Location = New System.Drawing.Point(12, 44)
        Me.lblLcl.Name = "lblLcl"
        Me.lblLcl.Size = New System.Drawing.Size(460, 16)
        Me.lblLcl.Text = "Local comment"
        '
        'txtLcl
        '
        Me.txtLcl.Location = New System.Drawing.Point(12, 62)
        Me.txtLcl.Multiline = True
        Me.txtLcl.Name = "txtLcl"
        Me.txtLcl.ReadOnly = True
        Me.txtLcl.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLcl.Size = New System.Drawing.Size(460, 70)
        '
        'lblSvr
        '
        Me.lblSvr.Location = New System.Drawing.Point(12, 140)
        Me.lblSvr.Name = "lblSvr"
        Me.lblSvr.Size = New System.Drawing.Size(460, 16)
        '
        'txtSvr
        '
        Me.txtSvr.Location = New System.Drawing.Point(12, 158)
        Me.txtSvr.Multiline = True
        Me.txtSvr.Name = "txtSvr"
        Me.txtSvr.ReadOnly = True
        Me.txtSvr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSvr.Size = New System.Drawing.Size(460, 70)
        '
        'lblNew
        '
        Me.lblNew.Location = New System.Drawing.Point(12, 236)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(460, 16)
        Me.lblNew.Text = "Comment to keep"
        '
        'txtNew
        '
        Me.txtNew.Location = New System.Drawing.Point(12, 254)
        Me.txtNew.Multiline = True
        Me.txtNew.Name = "txtNew"
        Me.txtNew.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNew.Size = New System.Drawing.Size(460, 70)
        '
        'btnTakeLcl
        '
        Me.btnTakeLcl.Location = New System.Drawing.Point(12, 332)
        Me.btnTakeLcl.Name = "btnTakeLcl"
        Me.btnTakeLcl.Size = New System.Drawing.Size(110, 24)
        Me.btnTakeLcl.Text = "Take local"
        '
        'btnTakeSvr
        '
        Me.btnTakeSvr.Location = New System.Drawing.Point(128, 332)
        Me.btnTakeSvr.Name = "btnTakeSvr"
        Me.btnTakeSvr.Size = New System.Drawing.Size(110, 24)
        Me.btnTakeSvr.Text = "Take server"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(182, 372)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 24)
        Me.btnOk.Text = "OK"
        '
        'btnLater
        '
        Me.btnLater.Location = New System.Drawing.Point(282, 372)
        Me.btnLater.Name = "btnLater"
        Me.btnLater.Size = New System.Drawing.Size(90, 24)
        Me.btnLater.Text = "Later"
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(382, 372)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(90, 24)
        Me.btnStop.Text = "Stop"
        '
        'frmCommentCompare
        '
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnLater
        Me.ClientSize = New System.Drawing.Size(484, 408)
        Me.Controls.Add(Me.lblDoc)
        Me.Controls.Add(Me.lblLcl)
        Me.Controls.Add(Me.txtLcl)
        Me.Controls.Add(Me.lblSvr)
        Me.Controls.Add(Me.txtSvr)
        Me.Controls.Add(Me.lblNew)
        Me.Controls.Add(Me.txtNew)
        Me.Controls.Add(Me.btnTakeLcl)
        Me.Controls.Add(Me.btnTakeSvr)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnLater)
        Me.Controls.Add(Me.btnStop)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCommentCompare"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Comment comparison"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDoc As System.Windows.Forms.Label
    Friend WithEvents lblLcl As System.Windows.Forms.Label
    Friend WithEvents txtLcl As System.Windows.Forms.TextBox
    Friend WithEvents lblSvr As System.Windows.Forms.Label
    Friend WithEvents txtSvr As System.Windows.Forms.TextBox
    Friend WithEvents lblNew As System.Windows.Forms.Label
    Friend WithEvents txtNew As System.Windows.Forms.TextBox
    Friend WithEvents btnTakeLcl As System.Windows.Forms.Button
    Friend WithEvents btnTakeSvr As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnLater As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
End Class
