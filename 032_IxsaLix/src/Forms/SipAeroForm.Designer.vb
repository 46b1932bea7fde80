Namespace Forms

Partial Class SipAeroForm

#Region "Windows Form Designer generated code"
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'SipAeroForm
        '
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SipAeroForm"
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
