<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBigFigure
    Inherits IxsaLix.Forms.SipSimpleForm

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
        Me.imgFigure = New IxsaLix.Controls.ZoomableImage
        Me.SuspendLayout()
        '
        'imgFigure
        '
        Me.imgFigure.BackColor = System.Drawing.Color.White
        Me.imgFigure.Dock = System.Windows.Forms.DockStyle.Fill
        Me.imgFigure.Location = New System.Drawing.Point(0, 0)
        Me.imgFigure.Name = "imgFigure"
        Me.imgFigure.Size = New System.Drawing.Size(681, 601)
        Me.imgFigure.TabIndex = 0
        '
        'FormBigFigure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(681, 601)
        Me.Controls.Add(Me.imgFigure)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(114, 100)
        Me.Name = "FormBigFigure"
        Me.Text = "Image"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imgFigure As IxsaLix.Controls.ZoomableImage
End Class
