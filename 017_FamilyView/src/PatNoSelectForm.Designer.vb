<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatNoSelectForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatNoSelectForm))
        Me.txtPatNo = New System.Windows.Forms.TextBox()
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.cmdCancl = New LngSelect.LocalisedControls.Button()
        Me.lblInfo = New LngSelect.LocalisedControls.Label()
        Me.SuspendLayout()
        '
        'txtPatNo
        '
        Me.txtPatNo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPatNo.Location = New System.Drawing.Point(12, 12)
        Me.txtPatNo.Multiline = True
        Me.txtPatNo.Name = "txtPatNo"
        Me.txtPatNo.Size = New System.Drawing.Size(260, 250)
        Me.txtPatNo.TabIndex = 0
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdOk.LngId = 122
        Me.cmdOk.Location = New System.Drawing.Point(14, 331)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(123, 23)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancl
        '
        Me.cmdCancl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancl.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdCancl.LngId = 24
        Me.cmdCancl.Location = New System.Drawing.Point(151, 331)
        Me.cmdCancl.Name = "cmdCancl"
        Me.cmdCancl.Size = New System.Drawing.Size(123, 23)
        Me.cmdCancl.TabIndex = 2
        Me.cmdCancl.Text = "Cancel"
        Me.cmdCancl.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblInfo.LngId = 2854
        Me.lblInfo.Location = New System.Drawing.Point(12, 271)
        Me.lblInfo.MaximumSize = New System.Drawing.Size(260, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(0, 13)
        Me.lblInfo.TabIndex = 3
        '
        'PatNoSelectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(286, 366)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cmdCancl)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtPatNo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(302, 404)
        Me.Name = "PatNoSelectForm"
        Me.Text = "PatNoSelectForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPatNo As TextBox
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdCancl As LngSelect.LocalisedControls.Button
    Friend WithEvents lblInfo As LngSelect.LocalisedControls.Label
End Class
