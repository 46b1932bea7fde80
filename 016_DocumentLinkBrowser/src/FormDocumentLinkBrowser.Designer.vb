<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDocumentLinkBrowser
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDocumentLinkBrowser))
        Me.DocumentLinkBrowser = New System.Windows.Forms.WebBrowser
        Me.DocumentLinkList = New System.Windows.Forms.DataGridView
        Me.ctmLinkList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctmOpen = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.ctmOpenWithDefault = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ctmModify = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.ctmDelete = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.lblOpenDocument = New LngSelect.LocalisedControls.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbAdd = New System.Windows.Forms.ToolStripSplitButton
        Me.tsbAddDocumentLink = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.tsbAddPatentLink = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.tsbModify = New System.Windows.Forms.ToolStripButton
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mitFile = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.mitExit = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.mitDocuments = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.mitAdd = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.mitAddDocumentLink = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.mitAddPatentLink = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.mitModify = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.mitDelete = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.mitHelp = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.ctmVisibleColumns = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctmVisibleColumnsTitle = New LngSelect.LocalisedControls.ToolStripMenuItem
        Me.ctmVisibleColumnsSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.docimg = New System.Windows.Forms.DataGridViewImageColumn
        Me.ccdocnokd = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.title = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Info = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.addedby = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.addedon = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.modifiedby = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.modifiedon = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.n_linkid = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.n_href = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.n_docid = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.DocumentLinkList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctmLinkList.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ctmVisibleColumns.SuspendLayout()
        Me.SuspendLayout()
        '
        'DocumentLinkBrowser
        '
        Me.DocumentLinkBrowser.AllowWebBrowserDrop = False
        Me.DocumentLinkBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentLinkBrowser.Location = New System.Drawing.Point(0, 0)
        Me.DocumentLinkBrowser.MinimumSize = New System.Drawing.Size(23, 20)
        Me.DocumentLinkBrowser.Name = "DocumentLinkBrowser"
        Me.DocumentLinkBrowser.Size = New System.Drawing.Size(1000, 517)
        Me.DocumentLinkBrowser.TabIndex = 2
        Me.DocumentLinkBrowser.Url = New System.Uri("", System.UriKind.Relative)
        '
        'DocumentLinkList
        '
        Me.DocumentLinkList.AllowUserToAddRows = False
        Me.DocumentLinkList.AllowUserToDeleteRows = False
        Me.DocumentLinkList.AllowUserToOrderColumns = True
        Me.DocumentLinkList.AllowUserToResizeRows = False
        Me.DocumentLinkList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DocumentLinkList.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DocumentLinkList.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.DocumentLinkList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DocumentLinkList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.docimg, Me.ccdocnokd, Me.title, Me.Info, Me.addedby, Me.addedon, Me.modifiedby, Me.modifiedon, Me.n_linkid, Me.n_href, Me.n_docid})
        Me.DocumentLinkList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentLinkList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DocumentLinkList.Location = New System.Drawing.Point(0, 0)
        Me.DocumentLinkList.MultiSelect = False
        Me.DocumentLinkList.Name = "DocumentLinkList"
        Me.DocumentLinkList.ReadOnly = True
        Me.DocumentLinkList.RowHeadersVisible = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocumentLinkList.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DocumentLinkList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocumentLinkList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DocumentLinkList.ShowEditingIcon = False
        Me.DocumentLinkList.Size = New System.Drawing.Size(1002, 111)
        Me.DocumentLinkList.StandardTab = True
        Me.DocumentLinkList.TabIndex = 1
        '
        'ctmLinkList
        '
        Me.ctmLinkList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctmOpen, Me.ctmOpenWithDefault, Me.ToolStripSeparator1, Me.ctmModify, Me.ctmDelete})
        Me.ctmLinkList.Name = "ctmLinkList"
        Me.ctmLinkList.Size = New System.Drawing.Size(219, 98)
        '
        'ctmOpen
        '
        Me.ctmOpen.LngId = CType(5068, Long)
        Me.ctmOpen.Name = "ctmOpen"
        Me.ctmOpen.Size = New System.Drawing.Size(218, 22)
        Me.ctmOpen.Text = "&Open"
        '
        'ctmOpenWithDefault
        '
        Me.ctmOpenWithDefault.LngId = CType(0, Long)
        Me.ctmOpenWithDefault.Name = "ctmOpenWithDefault"
        Me.ctmOpenWithDefault.Size = New System.Drawing.Size(218, 22)
        Me.ctmOpenWithDefault.Text = "Open with &default program"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(215, 6)
        '
        'ctmModify
        '
        Me.ctmModify.Enabled = False
        Me.ctmModify.LngId = CType(210, Long)
        Me.ctmModify.Name = "ctmModify"
        Me.ctmModify.Size = New System.Drawing.Size(218, 22)
        Me.ctmModify.Text = "Modify"
        '
        'ctmDelete
        '
        Me.ctmDelete.Enabled = False
        Me.ctmDelete.LngId = CType(106, Long)
        Me.ctmDelete.Name = "ctmDelete"
        Me.ctmDelete.Size = New System.Drawing.Size(218, 22)
        Me.ctmDelete.Text = "Delete"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 43)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DocumentLinkList)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1002, 635)
        Me.SplitContainer1.SplitterDistance = 111
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.DocumentLinkBrowser)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1002, 519)
        Me.Panel1.TabIndex = 3
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 49)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1008, 681)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblOpenDocument, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1002, 34)
        Me.TableLayoutPanel2.TabIndex = 5
        '
        'lblOpenDocument
        '
        Me.lblOpenDocument.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblOpenDocument.AutoSize = True
        Me.lblOpenDocument.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpenDocument.LngId = CType(0, Long)
        Me.lblOpenDocument.Location = New System.Drawing.Point(801, 10)
        Me.lblOpenDocument.Name = "lblOpenDocument"
        Me.lblOpenDocument.Size = New System.Drawing.Size(198, 14)
        Me.lblOpenDocument.TabIndex = 6
        Me.lblOpenDocument.Text = "To open a link doubleclick on it"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAdd, Me.tsbModify, Me.tsbDelete})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1008, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbAdd
        '
        Me.tsbAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAddDocumentLink, Me.tsbAddPatentLink})
        Me.tsbAdd.Image = Global.DocumentLinkBrowser.My.Resources.Resources.document_plus
        Me.tsbAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAdd.Name = "tsbAdd"
        Me.tsbAdd.Size = New System.Drawing.Size(63, 22)
        Me.tsbAdd.Text = "Add"
        '
        'tsbAddDocumentLink
        '
        Me.tsbAddDocumentLink.Image = Global.DocumentLinkBrowser.My.Resources.Resources.document_arrow
        Me.tsbAddDocumentLink.LngId = CType(2639, Long)
        Me.tsbAddDocumentLink.Name = "tsbAddDocumentLink"
        Me.tsbAddDocumentLink.Size = New System.Drawing.Size(166, 22)
        Me.tsbAddDocumentLink.Text = "Document Link"
        '
        'tsbAddPatentLink
        '
        Me.tsbAddPatentLink.Image = Global.DocumentLinkBrowser.My.Resources.Resources.script_arrow
        Me.tsbAddPatentLink.LngId = CType(2169, Long)
        Me.tsbAddPatentLink.Name = "tsbAddPatentLink"
        Me.tsbAddPatentLink.Size = New System.Drawing.Size(166, 22)
        Me.tsbAddPatentLink.Text = "Patent Link"
        '
        'tsbModify
        '
        Me.tsbModify.Enabled = False
        Me.tsbModify.Image = Global.DocumentLinkBrowser.My.Resources.Resources.document_pencil
        Me.tsbModify.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbModify.Name = "tsbModify"
        Me.tsbModify.Size = New System.Drawing.Size(67, 22)
        Me.tsbModify.Text = "Modify"
        '
        'tsbDelete
        '
        Me.tsbDelete.Enabled = False
        Me.tsbDelete.Image = Global.DocumentLinkBrowser.My.Resources.Resources.document_minus
        Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Size = New System.Drawing.Size(68, 22)
        Me.tsbDelete.Text = "Delete"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mitFile, Me.mitDocuments, Me.mitHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mitFile
        '
        Me.mitFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mitExit})
        Me.mitFile.LngId = CType(5065, Long)
        Me.mitFile.Name = "mitFile"
        Me.mitFile.Size = New System.Drawing.Size(40, 20)
        Me.mitFile.Text = "&File"
        '
        'mitExit
        '
        Me.mitExit.LngId = CType(0, Long)
        Me.mitExit.Name = "mitExit"
        Me.mitExit.Size = New System.Drawing.Size(97, 22)
        Me.mitExit.Text = "&Exit"
        '
        'mitDocuments
        '
        Me.mitDocuments.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mitAdd, Me.mitModify, Me.mitDelete})
        Me.mitDocuments.LngId = CType(0, Long)
        Me.mitDocuments.Name = "mitDocuments"
        Me.mitDocuments.Size = New System.Drawing.Size(89, 20)
        Me.mitDocuments.Text = "&Documents"
        '
        'mitAdd
        '
        Me.mitAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mitAddDocumentLink, Me.mitAddPatentLink})
        Me.mitAdd.LngId = CType(0, Long)
        Me.mitAdd.Name = "mitAdd"
        Me.mitAdd.Size = New System.Drawing.Size(115, 22)
        Me.mitAdd.Text = "&Add"
        '
        'mitAddDocumentLink
        '
        Me.mitAddDocumentLink.LngId = CType(0, Long)
        Me.mitAddDocumentLink.Name = "mitAddDocumentLink"
        Me.mitAddDocumentLink.Size = New System.Drawing.Size(166, 22)
        Me.mitAddDocumentLink.Text = "&Document Link"
        '
        'mitAddPatentLink
        '
        Me.mitAddPatentLink.LngId = CType(0, Long)
        Me.mitAddPatentLink.Name = "mitAddPatentLink"
        Me.mitAddPatentLink.Size = New System.Drawing.Size(166, 22)
        Me.mitAddPatentLink.Text = "&Patent Link"
        '
        'mitModify
        '
        Me.mitModify.Enabled = False
        Me.mitModify.LngId = CType(0, Long)
        Me.mitModify.Name = "mitModify"
        Me.mitModify.Size = New System.Drawing.Size(115, 22)
        Me.mitModify.Text = "&Modify"
        '
        'mitDelete
        '
        Me.mitDelete.Enabled = False
        Me.mitDelete.LngId = CType(0, Long)
        Me.mitDelete.Name = "mitDelete"
        Me.mitDelete.Size = New System.Drawing.Size(115, 22)
        Me.mitDelete.Text = "&Delete"
        '
        'mitHelp
        '
        Me.mitHelp.LngId = CType(5067, Long)
        Me.mitHelp.Name = "mitHelp"
        Me.mitHelp.Size = New System.Drawing.Size(47, 20)
        Me.mitHelp.Text = "&Help"
        '
        'ctmVisibleColumns
        '
        Me.ctmVisibleColumns.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ctmVisibleColumns.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctmVisibleColumnsTitle, Me.ctmVisibleColumnsSeparator})
        Me.ctmVisibleColumns.Name = "ctmVisibleColumns"
        Me.ctmVisibleColumns.ShowCheckMargin = True
        Me.ctmVisibleColumns.ShowImageMargin = False
        Me.ctmVisibleColumns.Size = New System.Drawing.Size(160, 32)
        Me.ctmVisibleColumns.Text = "Visible Columns"
        '
        'ctmVisibleColumnsTitle
        '
        Me.ctmVisibleColumnsTitle.Enabled = False
        Me.ctmVisibleColumnsTitle.LngId = CType(2687, Long)
        Me.ctmVisibleColumnsTitle.Name = "ctmVisibleColumnsTitle"
        Me.ctmVisibleColumnsTitle.Size = New System.Drawing.Size(159, 22)
        Me.ctmVisibleColumnsTitle.Text = "Visible Columns"
        '
        'ctmVisibleColumnsSeparator
        '
        Me.ctmVisibleColumnsSeparator.Name = "ctmVisibleColumnsSeparator"
        Me.ctmVisibleColumnsSeparator.Size = New System.Drawing.Size(156, 6)
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        Me.DataGridViewImageColumn1.HeaderText = ""
        Me.DataGridViewImageColumn1.MinimumWidth = 20
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Title"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewTextBoxColumn2.HeaderText = "Doc #"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 75
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle11
        Me.DataGridViewTextBoxColumn3.HeaderText = "Added by"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn4
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridViewTextBoxColumn4.HeaderText = "Added on"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 150
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "linkpath"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Visible = False
        Me.DataGridViewTextBoxColumn5.Width = 164
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "doctype"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Visible = False
        Me.DataGridViewTextBoxColumn6.Width = 163
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle13
        Me.DataGridViewTextBoxColumn7.HeaderText = "linkid"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "href"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "docid"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Visible = False
        '
        'docimg
        '
        Me.docimg.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        Me.docimg.HeaderText = ""
        Me.docimg.MinimumWidth = 20
        Me.docimg.Name = "docimg"
        Me.docimg.ReadOnly = True
        Me.docimg.Width = 20
        '
        'ccdocnokd
        '
        Me.ccdocnokd.HeaderText = "Patent number"
        Me.ccdocnokd.Name = "ccdocnokd"
        Me.ccdocnokd.ReadOnly = True
        '
        'title
        '
        Me.title.HeaderText = "Title"
        Me.title.Name = "title"
        Me.title.ReadOnly = True
        '
        'Info
        '
        Me.Info.HeaderText = "Info"
        Me.Info.Name = "Info"
        Me.Info.ReadOnly = True
        '
        'addedby
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.addedby.DefaultCellStyle = DataGridViewCellStyle2
        Me.addedby.HeaderText = "Added by"
        Me.addedby.Name = "addedby"
        Me.addedby.ReadOnly = True
        '
        'addedon
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.addedon.DefaultCellStyle = DataGridViewCellStyle3
        Me.addedon.HeaderText = "Added on"
        Me.addedon.Name = "addedon"
        Me.addedon.ReadOnly = True
        '
        'modifiedby
        '
        Me.modifiedby.HeaderText = "Last modified by"
        Me.modifiedby.Name = "modifiedby"
        Me.modifiedby.ReadOnly = True
        '
        'modifiedon
        '
        Me.modifiedon.HeaderText = "Last modified on"
        Me.modifiedon.Name = "modifiedon"
        Me.modifiedon.ReadOnly = True
        '
        'n_linkid
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.n_linkid.DefaultCellStyle = DataGridViewCellStyle4
        Me.n_linkid.HeaderText = "linkid"
        Me.n_linkid.Name = "n_linkid"
        Me.n_linkid.ReadOnly = True
        Me.n_linkid.Visible = False
        '
        'n_href
        '
        Me.n_href.HeaderText = "href"
        Me.n_href.Name = "n_href"
        Me.n_href.ReadOnly = True
        Me.n_href.Visible = False
        '
        'n_docid
        '
        Me.n_docid.HeaderText = "docid"
        Me.n_docid.Name = "n_docid"
        Me.n_docid.ReadOnly = True
        Me.n_docid.Visible = False
        '
        'FormDocumentLinkBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1008, 730)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "FormDocumentLinkBrowser"
        Me.Text = "Document Link Browser"
        CType(Me.DocumentLinkList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctmLinkList.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ctmVisibleColumns.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DocumentLinkBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents DocumentLinkList As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbModify As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAdd As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents tsbAddDocumentLink As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents tsbAddPatentLink As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mitFile As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents mitExit As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents mitDocuments As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents mitAdd As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents mitModify As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents mitDelete As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents mitAddDocumentLink As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents mitAddPatentLink As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblOpenDocument As LngSelect.LocalisedControls.Label
    Friend WithEvents mitHelp As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ctmLinkList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ctmOpen As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ctmOpenWithDefault As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ctmModify As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ctmDelete As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ctmVisibleColumns As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctmVisibleColumnsTitle As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents ctmVisibleColumnsSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents docimg As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents ccdocnokd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents title As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Info As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents addedby As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents addedon As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents modifiedby As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents modifiedon As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents n_linkid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents n_href As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents n_docid As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
