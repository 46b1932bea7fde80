<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetToTopForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetToTopForm))
        Me.lstCC = New System.Windows.Forms.ListBox()
        Me.lstType = New System.Windows.Forms.ListBox()
        Me.lstTop = New System.Windows.Forms.ListBox()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnMoveRight = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New LngSelect.LocalisedControls.Button()
        Me.SuspendLayout()
        '
        'lstCC
        '
        Me.lstCC.FormattingEnabled = True
        Me.lstCC.Location = New System.Drawing.Point(12, 12)
        Me.lstCC.Name = "lstCC"
        Me.lstCC.Size = New System.Drawing.Size(120, 420)
        Me.lstCC.TabIndex = 0
        '
        'lstType
        '
        Me.lstType.FormattingEnabled = True
        Me.lstType.Location = New System.Drawing.Point(138, 12)
        Me.lstType.Name = "lstType"
        Me.lstType.Size = New System.Drawing.Size(199, 420)
        Me.lstType.TabIndex = 1
        '
        'lstTop
        '
        Me.lstTop.FormattingEnabled = True
        Me.lstTop.Location = New System.Drawing.Point(388, 12)
        Me.lstTop.Name = "lstTop"
        Me.lstTop.Size = New System.Drawing.Size(203, 420)
        Me.lstTop.TabIndex = 3
        '
        'btnDel
        '
        Me.btnDel.Image = My.Resources.Resources.minus
        Me.btnDel.Location = New System.Drawing.Point(597, 98)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(39, 37)
        Me.btnDel.TabIndex = 6
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = My.Resources.Resources.Arrow_Down
        Me.btnMoveDown.Location = New System.Drawing.Point(597, 55)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(39, 37)
        Me.btnMoveDown.TabIndex = 5
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = My.Resources.Resources.Arrow_Up
        Me.btnMoveUp.Location = New System.Drawing.Point(597, 12)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(39, 37)
        Me.btnMoveUp.TabIndex = 4
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Image = My.Resources.Resources.Arrow_Right
        Me.btnMoveRight.Location = New System.Drawing.Point(343, 12)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(39, 37)
        Me.btnMoveRight.TabIndex = 2
        Me.btnMoveRight.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(597, 388)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(94, 21)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnCancel.LngId = 24
        Me.btnCancel.Location = New System.Drawing.Point(597, 415)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 21)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'SetToTopForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(703, 448)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.lstTop)
        Me.Controls.Add(Me.btnMoveRight)
        Me.Controls.Add(Me.lstType)
        Me.Controls.Add(Me.lstCC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SetToTopForm"
        Me.Text = "Set to top"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstCC As System.Windows.Forms.ListBox
    Friend WithEvents lstType As System.Windows.Forms.ListBox
    Friend WithEvents btnMoveRight As System.Windows.Forms.Button
    Friend WithEvents lstTop As System.Windows.Forms.ListBox
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.Button
End Class
