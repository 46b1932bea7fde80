namespace InAdmin {
    partial class frmBigView {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmBigView));
            this.splMain = new System.Windows.Forms.SplitContainer();
            this.lstGrp = new System.Windows.Forms.DataGridView();
            this.grpNme = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.noPms = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.read = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.ass = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.write = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.admin = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.viewer = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.grpId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panel3 = new System.Windows.Forms.Panel();
            this.txtGrpFlt = new System.Windows.Forms.TextBox();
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
            this.rbShowPermissionUsr = new System.Windows.Forms.RadioButton();
            this.rbShowAllUsr = new System.Windows.Forms.RadioButton();
            this.rbShowGroupUsr = new System.Windows.Forms.RadioButton();
            this.txtUsrFlt = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.lblSgt = new System.Windows.Forms.Label();
            this.splMain.Panel1.SuspendLayout();
            this.splMain.Panel2.SuspendLayout();
            this.splMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lstGrp)).BeginInit();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lstUsr)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splMain
            // 
            this.splMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splMain.Location = new System.Drawing.Point(12, 39);
            this.splMain.Name = "splMain";
            // 
            // splMain.Panel1
            // 
            this.splMain.Panel1.Controls.Add(this.lstGrp);
            this.splMain.Panel1.Controls.Add(this.panel3);
            // 
            // splMain.Panel2
            // 
            this.splMain.Panel2.Controls.Add(this.panel2);
            this.splMain.Panel2.Controls.Add(this.panel1);
            this.splMain.Size = new System.Drawing.Size(1154, 631);
            this.splMain.SplitterDistance = 552;
            this.splMain.TabIndex = 0;
            // 
            // lstGrp
            // 
            this.lstGrp.AllowUserToAddRows = false;
            this.lstGrp.AllowUserToDeleteRows = false;
            this.lstGrp.AllowUserToResizeRows = false;
            this.lstGrp.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight;
            this.lstGrp.ColumnHeadersHeight = 21;
            this.lstGrp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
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
            this.lstGrp.Location = new System.Drawing.Point(0, 27);
            this.lstGrp.MultiSelect = false;
            this.lstGrp.Name = "lstGrp";
            this.lstGrp.RowHeadersVisible = false;
            this.lstGrp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.lstGrp.ShowCellErrors = false;
            this.lstGrp.ShowCellToolTips = false;
            this.lstGrp.ShowEditingIcon = false;
            this.lstGrp.ShowRowErrors = false;
            this.lstGrp.Size = new System.Drawing.Size(552, 604);
            this.lstGrp.TabIndex = 5;
            // 
            // grpNme
            // 
            this.grpNme.HeaderText = "Group Name";
            this.grpNme.Name = "grpNme";
            this.grpNme.Width = 280;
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
            this.grpId.Visible = false;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.txtGrpFlt);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel3.Location = new System.Drawing.Point(0, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(552, 27);
            this.panel3.TabIndex = 4;
            // 
            // txtGrpFlt
            // 
            this.txtGrpFlt.Location = new System.Drawing.Point(0, 0);
            this.txtGrpFlt.Name = "txtGrpFlt";
            this.txtGrpFlt.Size = new System.Drawing.Size(173, 20);
            this.txtGrpFlt.TabIndex = 0;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.lstUsr);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 27);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(598, 604);
            this.panel2.TabIndex = 3;
            // 
            // lstUsr
            // 
            this.lstUsr.AllowUserToAddRows = false;
            this.lstUsr.AllowUserToDeleteRows = false;
            this.lstUsr.AllowUserToResizeRows = false;
            this.lstUsr.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight;
            this.lstUsr.ColumnHeadersHeight = 21;
            this.lstUsr.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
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
            this.lstUsr.Size = new System.Drawing.Size(598, 604);
            this.lstUsr.TabIndex = 4;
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
            this.panel1.Controls.Add(this.rbShowPermissionUsr);
            this.panel1.Controls.Add(this.rbShowAllUsr);
            this.panel1.Controls.Add(this.rbShowGroupUsr);
            this.panel1.Controls.Add(this.txtUsrFlt);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(598, 27);
            this.panel1.TabIndex = 2;
            // 
            // rbShowPermissionUsr
            // 
            this.rbShowPermissionUsr.AutoSize = true;
            this.rbShowPermissionUsr.Location = new System.Drawing.Point(450, 3);
            this.rbShowPermissionUsr.Name = "rbShowPermissionUsr";
            this.rbShowPermissionUsr.Size = new System.Drawing.Size(75, 17);
            this.rbShowPermissionUsr.TabIndex = 15;
            this.rbShowPermissionUsr.Text = "Permission";
            this.rbShowPermissionUsr.UseVisualStyleBackColor = true;
            // 
            // rbShowAllUsr
            // 
            this.rbShowAllUsr.AutoSize = true;
            this.rbShowAllUsr.Checked = true;
            this.rbShowAllUsr.Location = new System.Drawing.Point(318, 3);
            this.rbShowAllUsr.Name = "rbShowAllUsr";
            this.rbShowAllUsr.Size = new System.Drawing.Size(66, 17);
            this.rbShowAllUsr.TabIndex = 16;
            this.rbShowAllUsr.TabStop = true;
            this.rbShowAllUsr.Text = "Show All";
            this.rbShowAllUsr.UseVisualStyleBackColor = true;
            // 
            // rbShowGroupUsr
            // 
            this.rbShowGroupUsr.AutoSize = true;
            this.rbShowGroupUsr.Location = new System.Drawing.Point(390, 3);
            this.rbShowGroupUsr.Name = "rbShowGroupUsr";
            this.rbShowGroupUsr.Size = new System.Drawing.Size(54, 17);
            this.rbShowGroupUsr.TabIndex = 14;
            this.rbShowGroupUsr.Text = "Group";
            this.rbShowGroupUsr.UseVisualStyleBackColor = true;
            // 
            // txtUsrFlt
            // 
            this.txtUsrFlt.Location = new System.Drawing.Point(0, 0);
            this.txtUsrFlt.Name = "txtUsrFlt";
            this.txtUsrFlt.Size = new System.Drawing.Size(173, 20);
            this.txtUsrFlt.TabIndex = 0;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(12, 9);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(97, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Selected Segment:";
            // 
            // lblSgt
            // 
            this.lblSgt.AutoSize = true;
            this.lblSgt.Location = new System.Drawing.Point(115, 9);
            this.lblSgt.Name = "lblSgt";
            this.lblSgt.Size = new System.Drawing.Size(0, 13);
            this.lblSgt.TabIndex = 6;
            // 
            // frmBigView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1178, 682);
            this.Controls.Add(this.lblSgt);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.splMain);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmBigView";
            this.Text = "Invention Network Administration";
            this.splMain.Panel1.ResumeLayout(false);
            this.splMain.Panel2.ResumeLayout(false);
            this.splMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lstGrp)).EndInit();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lstUsr)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.SplitContainer splMain;
        private System.Windows.Forms.Panel panel2;
        public System.Windows.Forms.TextBox txtUsrFlt;
        public System.Windows.Forms.DataGridView lstUsr;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label label1;
        public System.Windows.Forms.Label lblSgt;
        public System.Windows.Forms.DataGridView lstGrp;
        private System.Windows.Forms.Panel panel3;
        public System.Windows.Forms.TextBox txtGrpFlt;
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
        public System.Windows.Forms.RadioButton rbShowPermissionUsr;
        public System.Windows.Forms.RadioButton rbShowAllUsr;
        public System.Windows.Forms.RadioButton rbShowGroupUsr;
    }
}
