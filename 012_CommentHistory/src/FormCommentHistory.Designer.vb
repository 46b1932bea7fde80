<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCommentHistory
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCommentHistory))
        Me.lstCmt = New IxsaLix.Controls.SipExtendedView
        Me.colLMod = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLModUserName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCmt = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.txtCmt = New IxsaLix.Controls.SipFlatTextBox
        Me.splitMain = New System.Windows.Forms.SplitContainer
        CType(Me.lstCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstCmt
        '
        Me.lstCmt.AllowUserToAddRows = False
        Me.lstCmt.AllowUserToDeleteRows = False
        Me.lstCmt.AllowUserToResizeRows = False
        Me.lstCmt.AutoResizeCols = True
        Me.lstCmt.BackgroundColor = System.Drawing.Color.White
        Me.lstCmt.BorderColor = System.Drawing.Color.Gray
        Me.lstCmt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstCmt.ColorGradientSelection = True
        Me.lstCmt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstCmt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLMod, Me.colLModUserName, Me.colCmt})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstCmt.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstCmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCmt.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstCmt.GridColor = System.Drawing.Color.White
        Me.lstCmt.Location = New System.Drawing.Point(0, 0)
        Me.lstCmt.Name = "lstCmt"
        Me.lstCmt.ResizeColumn = 2
        Me.lstCmt.RowHeadersVisible = False
        Me.lstCmt.RowHeight = 20
        Me.lstCmt.ScrollPosition = 0
        Me.lstCmt.SelectedKeys = CType(resources.GetObject("lstCmt.SelectedKeys"), System.Collections.ArrayList)
        Me.lstCmt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstCmt.ShowSubText = False
        Me.lstCmt.Size = New System.Drawing.Size(776, 390)
        Me.lstCmt.SubTextEndColumn = 0
        Me.lstCmt.SubTextHeight = 0
        Me.lstCmt.SubTextMultiline = False
        Me.lstCmt.SubTextPositionY = 0
        Me.lstCmt.SubTextStartColumn = 0
        Me.lstCmt.TabIndex = 1
        Me.lstCmt.VariantRowMarking = False
        '
        'colLMod
        '
        Me.colLMod.HeaderText = "Last Modified"
        Me.colLMod.Name = "colLMod"
        Me.colLMod.Width = 150
        '
        'colLModUserName
        '
        Me.colLModUserName.HeaderText = "Last Modifed User"
        Me.colLModUserName.Name = "colLModUserName"
        Me.colLModUserName.Width = 150
        '
        'colCmt
        '
        Me.colCmt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colCmt.HeaderText = "Comment"
        Me.colCmt.Name = "colCmt"
        '
        'txtCmt
        '
        Me.txtCmt.AutomatikScrollManagment = True
        Me.txtCmt.AutoUpdateLinks = True
        Me.txtCmt.BackColor = System.Drawing.SystemColors.Window
        Me.txtCmt.BorderColor = System.Drawing.Color.Black
        Me.txtCmt.DetectUrls = True
        Me.txtCmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCmt.DrawBorder = True
        Me.txtCmt.HideSelection = False
        Me.txtCmt.Location = New System.Drawing.Point(0, 0)
        Me.txtCmt.Multiline = True
        Me.txtCmt.Name = "txtCmt"
        Me.txtCmt.ReadOnly = True
        Me.txtCmt.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtCmt.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.txtCmt.ScrollPosition = 0
        Me.txtCmt.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtCmt.SelectedText = ""
        Me.txtCmt.SelectionBackColor = System.Drawing.Color.White
        Me.txtCmt.SelectionColor = System.Drawing.Color.Black
        Me.txtCmt.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCmt.SelectionLength = 0
        Me.txtCmt.SelectionStart = 0
        Me.txtCmt.SimpleSearchEnabled = False
        Me.txtCmt.Size = New System.Drawing.Size(776, 213)
        Me.txtCmt.TabIndex = 2
        Me.txtCmt.TextBoxWhiteBorder = CType(3, Long)
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.lstCmt)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.txtCmt)
        Me.splitMain.Size = New System.Drawing.Size(776, 607)
        Me.splitMain.SplitterDistance = 390
        Me.splitMain.TabIndex = 3
        '
        'FormCommentHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(776, 607)
        Me.Controls.Add(Me.splitMain)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormCommentHistory"
        Me.Text = "Comment History"
        CType(Me.lstCmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        Me.splitMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstCmt As IxsaLix.Controls.SipExtendedView
    Friend WithEvents colLMod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLModUserName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCmt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtCmt As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
End Class
