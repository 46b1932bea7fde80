<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSegmentSearch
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
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSegmentSearch))
        Me.ctrlSearchList = New IxsaLix.Controls.SipExtendedView()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLMod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.ctrlSearchList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctrlSearchList
        '
        Me.ctrlSearchList.AllowUserToAddRows = False
        Me.ctrlSearchList.AllowUserToDeleteRows = False
        Me.ctrlSearchList.AllowUserToResizeRows = False
        Me.ctrlSearchList.AutoResizeCols = True
        Me.ctrlSearchList.BackgroundColor = System.Drawing.Color.White
        Me.ctrlSearchList.BorderColor = System.Drawing.Color.Gray
        Me.ctrlSearchList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctrlSearchList.ColorGradientSelection = True
        Me.ctrlSearchList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ctrlSearchList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colLMod})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ctrlSearchList.DefaultCellStyle = DataGridViewCellStyle4
        Me.ctrlSearchList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlSearchList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ctrlSearchList.GridColor = System.Drawing.Color.White
        Me.ctrlSearchList.Location = New System.Drawing.Point(0, 0)
        Me.ctrlSearchList.MultiSelect = False
        Me.ctrlSearchList.Name = "ctrlSearchList"
        Me.ctrlSearchList.ResizeColumn = 0
        Me.ctrlSearchList.RowHeadersVisible = False
        Me.ctrlSearchList.RowHeight = 20
        Me.ctrlSearchList.ScrollPosition = 0
        Me.ctrlSearchList.SelectedKeys = CType(resources.GetObject("ctrlSearchList.SelectedKeys"), System.Collections.ArrayList)
        Me.ctrlSearchList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ctrlSearchList.ShowSubText = False
        Me.ctrlSearchList.Size = New System.Drawing.Size(410, 237)
        Me.ctrlSearchList.SubTextEndColumn = 0
        Me.ctrlSearchList.SubTextHeight = 0
        Me.ctrlSearchList.SubTextMultiline = False
        Me.ctrlSearchList.SubTextPositionY = 0
        Me.ctrlSearchList.SubTextStartColumn = 0
        Me.ctrlSearchList.TabIndex = 0
        Me.ctrlSearchList.VariantRowMarking = False
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        '
        'colLMod
        '
        Me.colLMod.HeaderText = "last modified"
        Me.colLMod.Name = "colLMod"
        Me.colLMod.Width = 110
        '
        'FormSegmentSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(410, 237)
        Me.Controls.Add(Me.ctrlSearchList)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSegmentSearch"
        Me.ShowInTaskbar = False
        Me.Text = "Search"
        CType(Me.ctrlSearchList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctrlSearchList As IxsaLix.Controls.SipExtendedView
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLMod As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
