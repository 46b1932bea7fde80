namespace InAdmin
{
    partial class frmSgtAdmin
    {

        #region Vom Windows Form-Designer generierter Code

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.TreeNode treeNode1 = new System.Windows.Forms.TreeNode("Knoten0");
            System.Windows.Forms.TreeNode treeNode2 = new System.Windows.Forms.TreeNode("Knoten1");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSgtAdmin));
            this.splMain = new System.Windows.Forms.SplitContainer();
            this.splLeft = new System.Windows.Forms.SplitContainer();
            this.tcLst = new System.Windows.Forms.TreeView();
            this.tcCms = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.textExportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sgtAddToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sgtRemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.imgLst = new System.Windows.Forms.ImageList(this.components);
            this.panel3 = new System.Windows.Forms.Panel();
            this.btnShowSgt = new System.Windows.Forms.Button();
            this.txtFindSgt = new System.Windows.Forms.TextBox();
            this.ctrlDsc = new System.Windows.Forms.RichTextBox();
            this.splRight = new System.Windows.Forms.SplitContainer();
            this.lstGrp = new System.Windows.Forms.DataGridView();
            this.grpNme = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.noPms = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.read = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.ass = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.write = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.admin = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.viewer = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.grpId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panel4 = new System.Windows.Forms.Panel();
            this.txGrpFlt = new System.Windows.Forms.TextBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.lstUsr = new System.Windows.Forms.DataGridView();
            this.Column1 = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.Column2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panel1 = new System.Windows.Forms.Panel();
            this.txtUsrFlt = new System.Windows.Forms.TextBox();
            this.btnReload = new System.Windows.Forms.Button();
            this.btnShowBigView = new System.Windows.Forms.Button();
            this.btnAddGrp = new System.Windows.Forms.Button();
            this.btnCopyGrp = new System.Windows.Forms.Button();
            this.btnDelGrp = new System.Windows.Forms.Button();
            this.btnAddUser = new System.Windows.Forms.Button();
            this.btnRemoveUser = new System.Windows.Forms.Button();
            this.panel5 = new System.Windows.Forms.Panel();
            this.rbShowAllUsr = new System.Windows.Forms.RadioButton();
            this.rbShowPermissionUsr = new System.Windows.Forms.RadioButton();
            this.rbShowGroupUsr = new System.Windows.Forms.RadioButton();
            this.splMain.Panel1.SuspendLayout();
            this.splMain.Panel2.SuspendLayout();
            this.splMain.SuspendLayout();
            this.splLeft.Panel1.SuspendLayout();
            this.splLeft.Panel2.SuspendLayout();
            this.splLeft.SuspendLayout();
            this.tcCms.SuspendLayout();
            this.panel3.SuspendLayout();
            this.splRight.Panel1.SuspendLayout();
            this.splRight.Panel2.SuspendLayout();
            this.splRight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lstGrp)).BeginInit();
            this.panel4.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lstUsr)).BeginInit();
            this.panel1.SuspendLayout();
            this.panel5.SuspendLayout();
            this.SuspendLayout();
            // 
            // splMain
            // 
            this.splMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splMain.Location = new System.Drawing.Point(12, 28);
            this.splMain.Name = "splMain";
            // 
            // splMain.Panel1
            // 
            this.splMain.Panel1.Controls.Add(this.splLeft);
            // 
            // splMain.Panel2
            // 
            this.splMain.Panel2.Controls.Add(this.splRight);
            this.splMain.Size = new System.Drawing.Size(957, 640);
            this.splMain.SplitterDistance = 340;
            this.splMain.TabIndex = 0;
            // 
            // splLeft
            // 
            this.splLeft.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splLeft.Location = new System.Drawing.Point(0, 0);
            this.splLeft.Name = "splLeft";
            this.splLeft.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splLeft.Panel1
            // 
            this.splLeft.Panel1.Controls.Add(this.tcLst);
            this.splLeft.Panel1.Controls.Add(this.panel3);
            // 
            // splLeft.Panel2
            // 
            this.splLeft.Panel2.Controls.Add(this.ctrlDsc);
            this.splLeft.Size = new System.Drawing.Size(340, 640);
            this.splLeft.SplitterDistance = 494;
            this.splLeft.TabIndex = 0;
            // 
            // tcLst
            // 
            this.tcLst.ContextMenuStrip = this.tcCms;
            this.tcLst.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tcLst.HideSelection = false;
            this.tcLst.ImageIndex = 0;
            this.tcLst.ImageList = this.imgLst;
            this.tcLst.Location = new System.Drawing.Point(0, 36);
            this.tcLst.Name = "tcLst";
            treeNode1.Name = "Knoten0";
            treeNode1.Text = "Knoten0";
            treeNode2.Name = "Knoten1";
            treeNode2.Text = "Knoten1";
            this.tcLst.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
            treeNode1,
            treeNode2});
            this.tcLst.SelectedImageIndex = 0;
            this.tcLst.Size = new System.Drawing.Size(340, 458);
            this.tcLst.TabIndex = 6;
            this.tcLst.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.tcLst_AfterLabelEdit);
            this.tcLst.LabelEdit = true;
            // 
            // tcCms
            // 
            this.tcCms.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.textExportToolStripMenuItem,
            this.sgtAddToolStripMenuItem,
            this.sgtRemToolStripMenuItem});
            this.tcCms.Name = "tcCms";
            this.tcCms.Size = new System.Drawing.Size(133, 26);
            // 
            // textExportToolStripMenuItem
            // 
            this.textExportToolStripMenuItem.Name = "textExportToolStripMenuItem";
            this.textExportToolStripMenuItem.Size = new System.Drawing.Size(132, 22);
            this.textExportToolStripMenuItem.Text = "Text export";
            this.textExportToolStripMenuItem.Click += new System.EventHandler(this.textExportToolStripMenuItem_Click);
            // 
            // sgtAddToolStripMenuItem
            // 
            this.sgtAddToolStripMenuItem.Name = "sgtAddToolStripMenuItem";
            this.sgtAddToolStripMenuItem.Size = new System.Drawing.Size(132, 22);
            this.sgtAddToolStripMenuItem.Text = "Add Segment";
            this.sgtAddToolStripMenuItem.Click += new System.EventHandler(this.sgtAddToolStripMenuItem_Click);
            // 
            // sgtRemToolStripMenuItem
            // 
            this.sgtRemToolStripMenuItem.Name = "sgtRemToolStripMenuItem";
            this.sgtRemToolStripMenuItem.Size = new System.Drawing.Size(132, 22);
            this.sgtRemToolStripMenuItem.Text = "Remove Segment";
            this.sgtRemToolStripMenuItem.Click += new System.EventHandler(this.sgtRemToolStripMenuItem_Click);
            // 
            // imgLst
            // 
            this.imgLst.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgLst.ImageStream")));
            this.imgLst.TransparentColor = System.Drawing.Color.Transparent;
            this.imgLst.Images.SetKeyName(0, "Kopie von ENTIRNET.ICO");
            this.imgLst.Images.SetKeyName(1, "g.bmp");
            this.imgLst.Images.SetKeyName(2, "v.bmp");
            this.imgLst.Images.SetKeyName(3, "vg.bmp");
            this.imgLst.Images.SetKeyName(4, "redarrow.png");
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.btnShowSgt);
            this.panel3.Controls.Add(this.txtFindSgt);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel3.Location = new System.Drawing.Point(0, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(340, 36);
            this.panel3.TabIndex = 5;
            // 
            // btnShowSgt
            // 
            this.btnShowSgt.Location = new System.Drawing.Point(179, 8);
            this.btnShowSgt.Name = "btnShowSgt";
            this.btnShowSgt.Size = new System.Drawing.Size(42, 20);
            this.btnShowSgt.TabIndex = 2;
            this.btnShowSgt.Text = "Show";
            this.btnShowSgt.UseVisualStyleBackColor = true;
            this.btnShowSgt.Click += new System.EventHandler(this.btnShowSgt_Click);
            // 
            // txtFindSgt
            // 
            this.txtFindSgt.Location = new System.Drawing.Point(0, 8);
            this.txtFindSgt.Name = "txtFindSgt";
            this.txtFindSgt.Size = new System.Drawing.Size(173, 20);
            this.txtFindSgt.TabIndex = 1;
            this.txtFindSgt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtFindSgt_KeyDown);
            // 
            // ctrlDsc
            // 
            this.ctrlDsc.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctrlDsc.Location = new System.Drawing.Point(0, 0);
            this.ctrlDsc.Name = "ctrlDsc";
            this.ctrlDsc.Size = new System.Drawing.Size(340, 142);
            this.ctrlDsc.TabIndex = 0;
            this.ctrlDsc.Text = "";
            // 
            // splRight
            // 
            this.splRight.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splRight.Location = new System.Drawing.Point(0, 0);
            this.splRight.Name = "splRight";
            this.splRight.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splRight.Panel1
            // 
            this.splRight.Panel1.Controls.Add(this.lstGrp);
            this.splRight.Panel1.Controls.Add(this.panel4);
            // 
            // splRight.Panel2
            // 
            this.splRight.Panel2.Controls.Add(this.panel2);
            this.splRight.Panel2.Controls.Add(this.panel1);
            this.splRight.Size = new System.Drawing.Size(613, 640);
            this.splRight.SplitterDistance = 396;
            this.splRight.TabIndex = 0;
            // 
            // lstGrp
            // 
            this.lstGrp.AllowUserToAddRows = false;
            this.lstGrp.AllowUserToDeleteRows = false;
            this.lstGrp.AllowUserToResizeRows = false;
            this.lstGrp.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight;
            this.lstGrp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.lstGrp.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.grpNme,
            this.noPms,
            this.read,
            this.ass,
            this.write,
            this.admin,
            this.viewer,
            this.grpId});
            this.lstGrp.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstGrp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.lstGrp.Location = new System.Drawing.Point(0, 36);
            this.lstGrp.MultiSelect = false;
            this.lstGrp.Name = "lstGrp";
            this.lstGrp.RowHeadersVisible = false;
            this.lstGrp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.lstGrp.ShowCellErrors = false;
            this.lstGrp.ShowCellToolTips = false;
            this.lstGrp.ShowEditingIcon = false;
            this.lstGrp.ShowRowErrors = false;
            this.lstGrp.Size = new System.Drawing.Size(613, 360);
            this.lstGrp.TabIndex = 6;
            // 
            // grpNme
            // 
            this.grpNme.HeaderText = "Group Name";
            this.grpNme.Name = "grpNme";
            this.grpNme.Width = 340;
            // 
            // noPms
            // 
            this.noPms.HeaderText = "no permission";
            this.noPms.Name = "noPms";
            this.noPms.ReadOnly = true;
            this.noPms.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.noPms.Width = 80;
            // 
            // read
            // 
            this.read.HeaderText = "read";
            this.read.Name = "read";
            this.read.ReadOnly = true;
            this.read.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.read.Width = 30;
            // 
            // ass
            // 
            this.ass.HeaderText = "assign";
            this.ass.Name = "ass";
            this.ass.ReadOnly = true;
            this.ass.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.ass.Width = 40;
            // 
            // write
            // 
            this.write.HeaderText = "write";
            this.write.Name = "write";
            this.write.ReadOnly = true;
            this.write.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.write.Width = 35;
            // 
            // admin
            // 
            this.admin.HeaderText = "admin";
            this.admin.Name = "admin";
            this.admin.ReadOnly = true;
            this.admin.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.admin.Width = 40;
            // 
            // viewer
            // 
            this.viewer.HeaderText = "viewer";
            this.viewer.Name = "viewer";
            this.viewer.ReadOnly = true;
            this.viewer.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.viewer.Width = 45;
            // 
            // grpId
            // 
            this.grpId.HeaderText = "grpId";
            this.grpId.Name = "grpId";
            this.grpId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.grpId.Visible = false;
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.txGrpFlt);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel4.Location = new System.Drawing.Point(0, 0);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(613, 36);
            this.panel4.TabIndex = 5;
            // 
            // txGrpFlt
            // 
            this.txGrpFlt.Location = new System.Drawing.Point(0, 8);
            this.txGrpFlt.Name = "txGrpFlt";
            this.txGrpFlt.Size = new System.Drawing.Size(173, 20);
            this.txGrpFlt.TabIndex = 1;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.lstUsr);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 36);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(613, 204);
            this.panel2.TabIndex = 5;
            // 
            // lstUsr
            // 
            this.lstUsr.AllowUserToAddRows = false;
            this.lstUsr.AllowUserToDeleteRows = false;
            this.lstUsr.AllowUserToResizeRows = false;
            this.lstUsr.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight;
            this.lstUsr.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.lstUsr.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column1,
            this.Column2,
            this.Column3,
            this.Column4,
            this.Column5,
            this.Column6,
            this.Column7});
            this.lstUsr.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstUsr.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.lstUsr.Location = new System.Drawing.Point(0, 0);
            this.lstUsr.MultiSelect = false;
            this.lstUsr.Name = "lstUsr";
            this.lstUsr.RowHeadersVisible = false;
            this.lstUsr.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.lstUsr.ShowCellErrors = false;
            this.lstUsr.ShowCellToolTips = false;
            this.lstUsr.ShowEditingIcon = false;
            this.lstUsr.ShowRowErrors = false;
            this.lstUsr.Size = new System.Drawing.Size(613, 204);
            this.lstUsr.TabIndex = 5;
            // 
            // Column1
            // 
            this.Column1.HeaderText = "";
            this.Column1.Name = "Column1";
            this.Column1.ReadOnly = true;
            this.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.Column1.Width = 30;
            // 
            // Column2
            // 
            this.Column2.HeaderText = "Username";
            this.Column2.Name = "Column2";
            this.Column2.Width = 140;
            // 
            // Column3
            // 
            this.Column3.HeaderText = "Name";
            this.Column3.Name = "Column3";
            this.Column3.Width = 110;
            // 
            // Column4
            // 
            this.Column4.HeaderText = "First Name";
            this.Column4.Name = "Column4";
            this.Column4.Width = 110;
            // 
            // Column5
            // 
            this.Column5.HeaderText = "E-Mail";
            this.Column5.Name = "Column5";
            this.Column5.Width = 120;
            // 
            // Column6
            // 
            this.Column6.HeaderText = "Permission";
            this.Column6.Name = "Column6";
            // 
            // Column7
            // 
            this.Column7.HeaderText = "usrId";
            this.Column7.Name = "Column7";
            this.Column7.Visible = false;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.txtUsrFlt);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(613, 36);
            this.panel1.TabIndex = 4;
            // 
            // txtUsrFlt
            // 
            this.txtUsrFlt.Location = new System.Drawing.Point(0, 8);
            this.txtUsrFlt.Name = "txtUsrFlt";
            this.txtUsrFlt.Size = new System.Drawing.Size(173, 20);
            this.txtUsrFlt.TabIndex = 1;
            // 
            // btnReload
            // 
            this.btnReload.Location = new System.Drawing.Point(12, -1);
            this.btnReload.Name = "btnReload";
            this.btnReload.Size = new System.Drawing.Size(75, 23);
            this.btnReload.TabIndex = 1;
            this.btnReload.Text = "Reload";
            this.btnReload.UseVisualStyleBackColor = true;
            this.btnReload.Click += new System.EventHandler(this.btnReload_Click);
            // 
            // btnShowBigView
            // 
            this.btnShowBigView.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnShowBigView.Location = new System.Drawing.Point(976, 278);
            this.btnShowBigView.Name = "btnShowBigView";
            this.btnShowBigView.Size = new System.Drawing.Size(75, 23);
            this.btnShowBigView.TabIndex = 2;
            this.btnShowBigView.Text = "maximize";
            this.btnShowBigView.UseVisualStyleBackColor = true;
            this.btnShowBigView.Click += new System.EventHandler(this.btnShowBigView_Click);
            // 
            // btnAddGrp
            // 
            this.btnAddGrp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAddGrp.Location = new System.Drawing.Point(976, 28);
            this.btnAddGrp.Name = "btnAddGrp";
            this.btnAddGrp.Size = new System.Drawing.Size(75, 23);
            this.btnAddGrp.TabIndex = 6;
            this.btnAddGrp.Text = "Add Group";
            this.btnAddGrp.UseVisualStyleBackColor = true;
            this.btnAddGrp.Click += new System.EventHandler(this.btnAddGrp_Click);
            // 
            // btnCopyGrp
            // 
            this.btnCopyGrp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCopyGrp.Location = new System.Drawing.Point(976, 57);
            this.btnCopyGrp.Name = "btnCopyGrp";
            this.btnCopyGrp.Size = new System.Drawing.Size(75, 23);
            this.btnCopyGrp.TabIndex = 7;
            this.btnCopyGrp.Text = "Copy Group";
            this.btnCopyGrp.UseVisualStyleBackColor = true;
            this.btnCopyGrp.Click += new System.EventHandler(this.btnCopyGrp_Click);
            // 
            // btnDelGrp
            // 
            this.btnDelGrp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDelGrp.Location = new System.Drawing.Point(976, 86);
            this.btnDelGrp.Name = "btnDelGrp";
            this.btnDelGrp.Size = new System.Drawing.Size(75, 23);
            this.btnDelGrp.TabIndex = 8;
            this.btnDelGrp.Text = "Remove";
            this.btnDelGrp.UseVisualStyleBackColor = true;
            this.btnDelGrp.Click += new System.EventHandler(this.btnDelGrp_Click);
            // 
            // btnAddUser
            // 
            this.btnAddUser.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAddUser.Location = new System.Drawing.Point(976, 464);
            this.btnAddUser.Name = "btnAddUser";
            this.btnAddUser.Size = new System.Drawing.Size(75, 23);
            this.btnAddUser.TabIndex = 9;
            this.btnAddUser.Text = "Add User";
            this.btnAddUser.UseVisualStyleBackColor = true;
            this.btnAddUser.Click += new System.EventHandler(this.btnAddUser_Click);
            // 
            // btnRemoveUser
            // 
            this.btnRemoveUser.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnRemoveUser.Location = new System.Drawing.Point(976, 493);
            this.btnRemoveUser.Name = "btnRemoveUser";
            this.btnRemoveUser.Size = new System.Drawing.Size(75, 23);
            this.btnRemoveUser.TabIndex = 10;
            this.btnRemoveUser.Text = "Remove";
            this.btnRemoveUser.UseVisualStyleBackColor = true;
            this.btnRemoveUser.Click += new System.EventHandler(this.btnRemoveUser_Click);
            // 
            // panel5
            // 
            this.panel5.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.panel5.Controls.Add(this.rbShowAllUsr);
            this.panel5.Controls.Add(this.rbShowPermissionUsr);
            this.panel5.Controls.Add(this.rbShowGroupUsr);
            this.panel5.Location = new System.Drawing.Point(975, 568);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(76, 100);
            this.panel5.TabIndex = 17;
            // 
            // rbShowAllUsr
            // 
            this.rbShowAllUsr.AutoSize = true;
            this.rbShowAllUsr.Checked = true;
            this.rbShowAllUsr.Location = new System.Drawing.Point(4, 3);
            this.rbShowAllUsr.Name = "rbShowAllUsr";
            this.rbShowAllUsr.Size = new System.Drawing.Size(66, 17);
            this.rbShowAllUsr.TabIndex = 19;
            this.rbShowAllUsr.TabStop = true;
            this.rbShowAllUsr.Text = "Show All";
            this.rbShowAllUsr.UseVisualStyleBackColor = true;
            // 
            // rbShowPermissionUsr
            // 
            this.rbShowPermissionUsr.AutoSize = true;
            this.rbShowPermissionUsr.Location = new System.Drawing.Point(4, 49);
            this.rbShowPermissionUsr.Name = "rbShowPermissionUsr";
            this.rbShowPermissionUsr.Size = new System.Drawing.Size(75, 17);
            this.rbShowPermissionUsr.TabIndex = 18;
            this.rbShowPermissionUsr.Text = "Permission";
            this.rbShowPermissionUsr.UseVisualStyleBackColor = true;
            // 
            // rbShowGroupUsr
            // 
            this.rbShowGroupUsr.AutoSize = true;
            this.rbShowGroupUsr.Location = new System.Drawing.Point(3, 26);
            this.rbShowGroupUsr.Name = "rbShowGroupUsr";
            this.rbShowGroupUsr.Size = new System.Drawing.Size(54, 17);
            this.rbShowGroupUsr.TabIndex = 17;
            this.rbShowGroupUsr.Text = "Group";
            this.rbShowGroupUsr.UseVisualStyleBackColor = true;
            // 
            // frmSgtAdmin
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1057, 680);
            this.Controls.Add(this.panel5);
            this.Controls.Add(this.btnRemoveUser);
            this.Controls.Add(this.btnAddUser);
            this.Controls.Add(this.btnDelGrp);
            this.Controls.Add(this.btnCopyGrp);
            this.Controls.Add(this.btnAddGrp);
            this.Controls.Add(this.btnShowBigView);
            this.Controls.Add(this.btnReload);
            this.Controls.Add(this.splMain);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmSgtAdmin";
            this.Text = "Invention Network Administration";
            this.TransparencyKey = System.Drawing.Color.Fuchsia;
            this.splMain.Panel1.ResumeLayout(false);
            this.splMain.Panel2.ResumeLayout(false);
            this.splMain.ResumeLayout(false);
            this.splLeft.Panel1.ResumeLayout(false);
            this.splLeft.Panel2.ResumeLayout(false);
            this.splLeft.ResumeLayout(false);
            this.tcCms.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.splRight.Panel1.ResumeLayout(false);
            this.splRight.Panel2.ResumeLayout(false);
            this.splRight.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lstGrp)).EndInit();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lstUsr)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        private System.Windows.Forms.SplitContainer splMain;
        private System.Windows.Forms.SplitContainer splLeft;
        private System.Windows.Forms.RichTextBox ctrlDsc;
        private System.Windows.Forms.SplitContainer splRight;
        private System.Windows.Forms.Button btnReload;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ImageList imgLst;
        private System.Windows.Forms.Button btnShowBigView;
        private System.Windows.Forms.ContextMenuStrip tcCms;
        private System.Windows.Forms.ToolStripMenuItem textExportToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem sgtAddToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem sgtRemToolStripMenuItem;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.DataGridView lstUsr;
        private System.Windows.Forms.Panel panel1;
        public System.Windows.Forms.TextBox txtUsrFlt;
        private System.Windows.Forms.Button btnAddGrp;
        private System.Windows.Forms.Button btnCopyGrp;
        private System.Windows.Forms.Button btnDelGrp;
        private System.Windows.Forms.Button btnAddUser;
        private System.Windows.Forms.Button btnRemoveUser;
        private System.Windows.Forms.TreeView tcLst;
        private System.Windows.Forms.Panel panel3;
        public System.Windows.Forms.TextBox txtFindSgt;
        private System.Windows.Forms.DataGridView lstGrp;
        private System.Windows.Forms.Panel panel4;
        public System.Windows.Forms.TextBox txGrpFlt;
        private System.Windows.Forms.Button btnShowSgt;
        private System.Windows.Forms.DataGridViewTextBoxColumn grpNme;
        private System.Windows.Forms.DataGridViewCheckBoxColumn noPms;
        private System.Windows.Forms.DataGridViewCheckBoxColumn read;
        private System.Windows.Forms.DataGridViewCheckBoxColumn ass;
        private System.Windows.Forms.DataGridViewCheckBoxColumn write;
        private System.Windows.Forms.DataGridViewCheckBoxColumn admin;
        private System.Windows.Forms.DataGridViewCheckBoxColumn viewer;
        private System.Windows.Forms.DataGridViewTextBoxColumn grpId;
        private System.Windows.Forms.DataGridViewCheckBoxColumn Column1;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column2;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column3;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column4;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column5;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column6;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column7;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.RadioButton rbShowAllUsr;
        private System.Windows.Forms.RadioButton rbShowPermissionUsr;
        private System.Windows.Forms.RadioButton rbShowGroupUsr;
    }
}
