<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplicantsOverviewForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplicantsOverviewForm))
        Me.textBoxSmrt = New IxsaLix.Controls.SmartTextBox()
        Me.lstTopApp = New IxsaLix.Controls.SipExtendedView()
        Me.chkCummulated = New LngSelect.LocalisedControls.CheckBox()
        Me.btnSearch = New LngSelect.LocalisedControls.Button()
        Me.btnExport = New LngSelect.LocalisedControls.Button()
        Me.btnOk = New LngSelect.LocalisedControls.Button()
        Me.btnSelAll = New LngSelect.LocalisedControls.Button()
        CType(Me.lstTopApp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'textBoxSmrt
        '
        Me.textBoxSmrt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxSmrt.AutomatikScrollManagment = True
        Me.textBoxSmrt.AutoUpdateLinks = True
        Me.textBoxSmrt.BackColor = System.Drawing.SystemColors.Window
        Me.textBoxSmrt.BorderColor = System.Drawing.Color.Gray
        Me.textBoxSmrt.DetectUrls = True
        Me.textBoxSmrt.DrawBorder = True
        Me.textBoxSmrt.HideSelection = False
        Me.textBoxSmrt.Location = New System.Drawing.Point(12, 12)
        Me.textBoxSmrt.Multiline = True
        Me.textBoxSmrt.Name = "textBoxSmrt"
        Me.textBoxSmrt.ReadOnly = False
        Me.textBoxSmrt.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Microsoft Sans" & _
            " Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.textBoxSmrt.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.textBoxSmrt.ScrollPosition = 0
        Me.textBoxSmrt.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.textBoxSmrt.SelectedText = ""
        Me.textBoxSmrt.SelectionBackColor = System.Drawing.Color.White
        Me.textBoxSmrt.SelectionColor = System.Drawing.Color.Black
        Me.textBoxSmrt.SelectionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textBoxSmrt.SelectionLength = 0
        Me.textBoxSmrt.SelectionStart = 0
        Me.textBoxSmrt.SimpleSearchEnabled = False
        Me.textBoxSmrt.Size = New System.Drawing.Size(251, 25)
        Me.textBoxSmrt.TabIndex = 3
        Me.textBoxSmrt.TextBoxWhiteBorder = CType(3, Long)
        '
        'lstTopApp
        '
        Me.lstTopApp.AllowUserToAddRows = False
        Me.lstTopApp.AllowUserToDeleteRows = False
        Me.lstTopApp.AllowUserToResizeRows = False
        Me.lstTopApp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstTopApp.AutoResizeCols = True
        Me.lstTopApp.BackgroundColor = System.Drawing.Color.White
        Me.lstTopApp.BorderColor = System.Drawing.Color.Gray
        Me.lstTopApp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstTopApp.ColorGradientSelection = True
        Me.lstTopApp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstTopApp.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstTopApp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstTopApp.GridColor = System.Drawing.Color.White
        Me.lstTopApp.Location = New System.Drawing.Point(12, 43)
        Me.lstTopApp.Name = "lstTopApp"
        Me.lstTopApp.ResizeColumn = -1
        Me.lstTopApp.RowHeadersVisible = False
        Me.lstTopApp.RowHeight = 20
        Me.lstTopApp.ScrollPosition = 0
        Me.lstTopApp.SelectedKeys = CType(resources.GetObject("lstTopApp.SelectedKeys"), System.Collections.ArrayList)
        Me.lstTopApp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstTopApp.ShowSubText = False
        Me.lstTopApp.Size = New System.Drawing.Size(390, 569)
        Me.lstTopApp.SubTextEndColumn = 0
        Me.lstTopApp.SubTextHeight = 0
        Me.lstTopApp.SubTextMultiline = False
        Me.lstTopApp.SubTextPositionY = 0
        Me.lstTopApp.SubTextStartColumn = 0
        Me.lstTopApp.TabIndex = 0
        Me.lstTopApp.VariantRowMarking = False
        '
        'chkCummulated
        '
        Me.chkCummulated.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkCummulated.AutoSize = True
        Me.chkCummulated.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkCummulated.LngId = CType(2803, Long)
        Me.chkCummulated.Location = New System.Drawing.Point(12, 620)
        Me.chkCummulated.Name = "chkCummulated"
        Me.chkCummulated.Size = New System.Drawing.Size(123, 17)
        Me.chkCummulated.TabIndex = 30
        Me.chkCummulated.Text = "Show cumulative"
        Me.chkCummulated.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnSearch.LngId = CType(113, Long)
        Me.btnSearch.Location = New System.Drawing.Point(269, 12)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(133, 25)
        Me.btnSearch.TabIndex = 31
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnExport.LngId = CType(0, Long)
        Me.btnExport.Location = New System.Drawing.Point(13, 653)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(192, 25)
        Me.btnExport.TabIndex = 32
        Me.btnExport.Text = "Excel export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnOk.LngId = CType(122, Long)
        Me.btnOk.Location = New System.Drawing.Point(214, 653)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(192, 25)
        Me.btnOk.TabIndex = 33
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnSelAll
        '
        Me.btnSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelAll.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.btnSelAll.LngId = CType(255, Long)
        Me.btnSelAll.Location = New System.Drawing.Point(214, 622)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(190, 25)
        Me.btnSelAll.TabIndex = 34
        Me.btnSelAll.Text = "Select all"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'ApplicantsOverviewForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 686)
        Me.Controls.Add(Me.btnSelAll)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.chkCummulated)
        Me.Controls.Add(Me.textBoxSmrt)
        Me.Controls.Add(Me.lstTopApp)
        Me.Name = "ApplicantsOverviewForm"
        CType(Me.lstTopApp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstTopApp As IxsaLix.Controls.SipExtendedView
    Friend WithEvents textBoxSmrt As IxsaLix.Controls.SmartTextBox
    Friend WithEvents chkCummulated As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents btnSearch As LngSelect.LocalisedControls.Button
    Friend WithEvents btnExport As LngSelect.LocalisedControls.Button
    Friend WithEvents btnOk As LngSelect.LocalisedControls.Button
    Friend WithEvents btnSelAll As LngSelect.LocalisedControls.Button
End Class
