namespace WordExport
{
    partial class FormExportSetting : System.Windows.Forms.Form
    {

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormExportSetting));
            this.Panel2 = new System.Windows.Forms.Panel();
            this.lblInfo = new LngSelect.LocalisedControls.Label();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.btnTemplate = new LngSelect.LocalisedControls.SipSimpleButton();
            this.btnFamilyView = new LngSelect.LocalisedControls.SipSimpleButton();
            this.progBar = new IxsaLix.Controls.SipProgressBar();
            this.btnCancel = new LngSelect.LocalisedControls.SipSimpleButton();
            this.btnOk = new LngSelect.LocalisedControls.SipSimpleButton();
            this.tmrProgressRefresh = new System.Windows.Forms.Timer(this.components);
            this.gbExportDetails = new LngSelect.LocalisedControls.GroupBox();
            this.chkCpc = new LngSelect.LocalisedControls.CheckBox();
            this.chkDirectory = new LngSelect.LocalisedControls.CheckBox();
            this.chkEnableHighlighting = new LngSelect.LocalisedControls.CheckBox();
            this.nudMaxPatfamCnt = new System.Windows.Forms.NumericUpDown();
            this.Label1 = new LngSelect.LocalisedControls.Label();
            this.chkImage = new LngSelect.LocalisedControls.CheckBox();
            this.chkTitle = new LngSelect.LocalisedControls.CheckBox();
            this.chkPatFam = new LngSelect.LocalisedControls.CheckBox();
            this.chkDescription = new LngSelect.LocalisedControls.CheckBox();
            this.chkClaims = new LngSelect.LocalisedControls.CheckBox();
            this.chkIPC = new LngSelect.LocalisedControls.CheckBox();
            this.chkDocNoLink = new LngSelect.LocalisedControls.CheckBox();
            this.chkFigures = new LngSelect.LocalisedControls.CheckBox();
            this.chkAbst = new LngSelect.LocalisedControls.CheckBox();
            this.chkLegalStat = new LngSelect.LocalisedControls.CheckBox();
            this.chkInv = new LngSelect.LocalisedControls.CheckBox();
            this.chkApp = new LngSelect.LocalisedControls.CheckBox();
            this.btnHelp = new LngSelect.LocalisedControls.SipSimpleButton();
            this.gbWordDetails = new LngSelect.LocalisedControls.GroupBox();
            this.txtExportTitleInfo = new IxsaLix.Controls.SipFlatTextBox();
            this.lblExportTitleInfo = new LngSelect.LocalisedControls.Label();
            this.btnChkAll = new LngSelect.LocalisedControls.SipSimpleButton();
            this.GroupBox2 = new LngSelect.LocalisedControls.GroupBox();
            this.ddbFlags = new IxsaLix.Controls.SipDropDownButton();
            this.chkDocCmt = new LngSelect.LocalisedControls.CheckBox();
            this.Label2 = new LngSelect.LocalisedControls.Label();
            this.chkCorpAbst = new LngSelect.LocalisedControls.CheckBox();
            this.lstAddFlds = new IxsaLix.Controls.SipExtendedView();
            this.colChk = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.colAddFldName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chkPdfLink = new LngSelect.LocalisedControls.CheckBox();
            this.Panel2.SuspendLayout();
            this.Panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnTemplate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnFamilyView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnCancel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnOk)).BeginInit();
            this.gbExportDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMaxPatfamCnt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnHelp)).BeginInit();
            this.gbWordDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnChkAll)).BeginInit();
            this.GroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ddbFlags)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lstAddFlds)).BeginInit();
            this.SuspendLayout();
            // 
            // Panel2
            // 
            this.Panel2.Controls.Add(this.lblInfo);
            this.Panel2.Location = new System.Drawing.Point(10, 12);
            this.Panel2.Name = "Panel2";
            this.Panel2.Size = new System.Drawing.Size(427, 77);
            this.Panel2.TabIndex = 46;
            // 
            // lblInfo
            // 
            this.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblInfo.Font = new System.Drawing.Font("Verdana", 9F);
            this.lblInfo.LngId = 2621;
            this.lblInfo.Location = new System.Drawing.Point(0, 0);
            this.lblInfo.Name = "lblInfo";
            this.lblInfo.Size = new System.Drawing.Size(427, 77);
            this.lblInfo.TabIndex = 14;
            this.lblInfo.Text = "Um ein Microsoft Word Dokument zu erzeugen, wählen Sie Bitte die Informationen, die hinzugefügt werden sollen.";
            // 
            // Panel1
            // 
            this.Panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.Panel1.Controls.Add(this.btnTemplate);
            this.Panel1.Controls.Add(this.btnFamilyView);
            this.Panel1.Controls.Add(this.progBar);
            this.Panel1.Controls.Add(this.btnCancel);
            this.Panel1.Controls.Add(this.btnOk);
            this.Panel1.Location = new System.Drawing.Point(10, 605);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(457, 87);
            this.Panel1.TabIndex = 43;
            // 
            // btnTemplate
            // 
            this.btnTemplate.AllowDrag = false;
            this.btnTemplate.BackColor = System.Drawing.SystemColors.Control;
            this.btnTemplate.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.btnTemplate.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnTemplate.ButtonText = "OK";
            this.btnTemplate.Checked = false;
            this.btnTemplate.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnTemplate.DrawEdge = true;
            this.btnTemplate.FixedBackColor = System.Drawing.SystemColors.Control;
            this.btnTemplate.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal;
            this.btnTemplate.Font = new System.Drawing.Font("Verdana", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnTemplate.GlowEnabled = false;
            this.btnTemplate.Image = null;
            this.btnTemplate.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left;
            this.btnTemplate.LngId = 7082;
            this.btnTemplate.Location = new System.Drawing.Point(1, 8);
            this.btnTemplate.Name = "btnTemplate";
            this.btnTemplate.PaintBorder = true;
            this.btnTemplate.ShowFocus = true;
            this.btnTemplate.Size = new System.Drawing.Size(114, 23);
            this.btnTemplate.TabIndex = 13;
            this.btnTemplate.Text = "Formatvorlage";
            this.btnTemplate.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnTemplate.ToolTip = "";
            this.btnTemplate.UseFixedBackColor = false;
            this.btnTemplate.Click += new System.EventHandler(this.btnTemplate_Click);
            // 
            // btnFamilyView
            // 
            this.btnFamilyView.AllowDrag = false;
            this.btnFamilyView.BackColor = System.Drawing.SystemColors.Control;
            this.btnFamilyView.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.btnFamilyView.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnFamilyView.ButtonText = "OK";
            this.btnFamilyView.Checked = false;
            this.btnFamilyView.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnFamilyView.DrawEdge = true;
            this.btnFamilyView.FixedBackColor = System.Drawing.SystemColors.Control;
            this.btnFamilyView.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal;
            this.btnFamilyView.Font = new System.Drawing.Font("Verdana", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnFamilyView.GlowEnabled = false;
            this.btnFamilyView.Image = null;
            this.btnFamilyView.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left;
            this.btnFamilyView.LngId = 2844;
            this.btnFamilyView.Location = new System.Drawing.Point(252, 8);
            this.btnFamilyView.Name = "btnFamilyView";
            this.btnFamilyView.PaintBorder = true;
            this.btnFamilyView.ShowFocus = true;
            this.btnFamilyView.Size = new System.Drawing.Size(205, 23);
            this.btnFamilyView.TabIndex = 49;
            this.btnFamilyView.Text = "Familienmitglieder auswählen";
            this.btnFamilyView.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnFamilyView.ToolTip = "";
            this.btnFamilyView.UseFixedBackColor = false;
            this.btnFamilyView.Click += new System.EventHandler(this.btnFamilyView_Click);
            // 
            // progBar
            // 
            this.progBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.progBar.GrayPercent = 0;
            this.progBar.GreenPercent = 0;
            this.progBar.Location = new System.Drawing.Point(0, 66);
            this.progBar.Name = "progBar";
            this.progBar.OneStepTimeMS = 0;
            this.progBar.RedPercent = 0;
            this.progBar.Size = new System.Drawing.Size(457, 21);
            this.progBar.TabIndex = 40;
            this.progBar.Visible = false;
            // 
            // btnCancel
            // 
            this.btnCancel.AllowDrag = false;
            this.btnCancel.BackColor = System.Drawing.SystemColors.Control;
            this.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.btnCancel.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnCancel.ButtonText = "Abbrechen";
            this.btnCancel.Checked = false;
            this.btnCancel.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnCancel.DrawEdge = true;
            this.btnCancel.FixedBackColor = System.Drawing.SystemColors.Control;
            this.btnCancel.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal;
            this.btnCancel.Font = new System.Drawing.Font("Verdana", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCancel.GlowEnabled = false;
            this.btnCancel.Image = null;
            this.btnCancel.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left;
            this.btnCancel.LngId = 24;
            this.btnCancel.Location = new System.Drawing.Point(367, 37);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.PaintBorder = true;
            this.btnCancel.ShowFocus = true;
            this.btnCancel.Size = new System.Drawing.Size(90, 23);
            this.btnCancel.TabIndex = 13;
            this.btnCancel.Text = "Abbrechen";
            this.btnCancel.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnCancel.ToolTip = "";
            this.btnCancel.UseFixedBackColor = false;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOk
            // 
            this.btnOk.AllowDrag = false;
            this.btnOk.BackColor = System.Drawing.SystemColors.Control;
            this.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.btnOk.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnOk.ButtonText = "OK";
            this.btnOk.Checked = false;
            this.btnOk.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnOk.DrawEdge = true;
            this.btnOk.FixedBackColor = System.Drawing.SystemColors.Control;
            this.btnOk.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal;
            this.btnOk.Font = new System.Drawing.Font("Verdana", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnOk.GlowEnabled = false;
            this.btnOk.Image = null;
            this.btnOk.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left;
            this.btnOk.LngId = 122;
            this.btnOk.Location = new System.Drawing.Point(252, 37);
            this.btnOk.Name = "btnOk";
            this.btnOk.PaintBorder = true;
            this.btnOk.ShowFocus = true;
            this.btnOk.Size = new System.Drawing.Size(90, 23);
            this.btnOk.TabIndex = 12;
            this.btnOk.Text = "OK";
            this.btnOk.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnOk.ToolTip = "";
            this.btnOk.UseFixedBackColor = false;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // tmrProgressRefresh
            // 
            this.tmrProgressRefresh.Tick += new System.EventHandler(this.tmrProgressRefresh_Tick);
            // 
            // gbExportDetails
            // 
            this.gbExportDetails.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.gbExportDetails.Controls.Add(this.chkPdfLink);
            this.gbExportDetails.Controls.Add(this.chkCpc);
            this.gbExportDetails.Controls.Add(this.chkDirectory);
            this.gbExportDetails.Controls.Add(this.chkEnableHighlighting);
            this.gbExportDetails.Controls.Add(this.nudMaxPatfamCnt);
            this.gbExportDetails.Controls.Add(this.Label1);
            this.gbExportDetails.Controls.Add(this.chkImage);
            this.gbExportDetails.Controls.Add(this.chkTitle);
            this.gbExportDetails.Controls.Add(this.chkPatFam);
            this.gbExportDetails.Controls.Add(this.chkDescription);
            this.gbExportDetails.Controls.Add(this.chkClaims);
            this.gbExportDetails.Controls.Add(this.chkIPC);
            this.gbExportDetails.Controls.Add(this.chkDocNoLink);
            this.gbExportDetails.Controls.Add(this.chkFigures);
            this.gbExportDetails.Controls.Add(this.chkAbst);
            this.gbExportDetails.Controls.Add(this.chkLegalStat);
            this.gbExportDetails.Controls.Add(this.chkInv);
            this.gbExportDetails.Controls.Add(this.chkApp);
            this.gbExportDetails.Font = new System.Drawing.Font("Verdana", 9F);
            this.gbExportDetails.LngId = 2626;
            this.gbExportDetails.Location = new System.Drawing.Point(10, 61);
            this.gbExportDetails.Name = "gbExportDetails";
            this.gbExportDetails.Size = new System.Drawing.Size(457, 247);
            this.gbExportDetails.TabIndex = 44;
            this.gbExportDetails.TabStop = false;
            this.gbExportDetails.Text = "Bibliografische Daten und Volltexte";
            // 
            // chkCpc
            // 
            this.chkCpc.AutoSize = true;
            this.chkCpc.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkCpc.LngId = 7105;
            this.chkCpc.Location = new System.Drawing.Point(248, 93);
            this.chkCpc.Name = "chkCpc";
            this.chkCpc.Size = new System.Drawing.Size(52, 18);
            this.chkCpc.TabIndex = 46;
            this.chkCpc.Text = "CPC";
            this.chkCpc.UseVisualStyleBackColor = true;
            // 
            // chkDirectory
            // 
            this.chkDirectory.AutoSize = true;
            this.chkDirectory.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkDirectory.LngId = 7084;
            this.chkDirectory.Location = new System.Drawing.Point(194, 164);
            this.chkDirectory.Name = "chkDirectory";
            this.chkDirectory.Size = new System.Drawing.Size(140, 18);
            this.chkDirectory.TabIndex = 45;
            this.chkDirectory.Text = "Inhaltsverzeichnis";
            this.chkDirectory.UseVisualStyleBackColor = true;
            // 
            // chkEnableHighlighting
            // 
            this.chkEnableHighlighting.AutoSize = true;
            this.chkEnableHighlighting.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkEnableHighlighting.LngId = 2434;
            this.chkEnableHighlighting.Location = new System.Drawing.Point(194, 188);
            this.chkEnableHighlighting.Name = "chkEnableHighlighting";
            this.chkEnableHighlighting.Size = new System.Drawing.Size(166, 18);
            this.chkEnableHighlighting.TabIndex = 44;
            this.chkEnableHighlighting.Text = "Highlighting aktivieren";
            this.chkEnableHighlighting.UseVisualStyleBackColor = true;
            // 
            // nudMaxPatfamCnt
            // 
            this.nudMaxPatfamCnt.Enabled = false;
            this.nudMaxPatfamCnt.Location = new System.Drawing.Point(386, 21);
            this.nudMaxPatfamCnt.Maximum = new decimal(new int[] {
            65000,
            0,
            0,
            0});
            this.nudMaxPatfamCnt.Name = "nudMaxPatfamCnt";
            this.nudMaxPatfamCnt.Size = new System.Drawing.Size(47, 22);
            this.nudMaxPatfamCnt.TabIndex = 43;
            this.nudMaxPatfamCnt.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // Label1
            // 
            this.Label1.AutoSize = true;
            this.Label1.Font = new System.Drawing.Font("Verdana", 9F);
            this.Label1.LngId = 110;
            this.Label1.Location = new System.Drawing.Point(343, 23);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(37, 14);
            this.Label1.TabIndex = 42;
            this.Label1.Text = "max.";
            // 
            // chkImage
            // 
            this.chkImage.AutoSize = true;
            this.chkImage.Checked = true;
            this.chkImage.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkImage.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkImage.LngId = 2315;
            this.chkImage.Location = new System.Drawing.Point(6, 69);
            this.chkImage.Name = "chkImage";
            this.chkImage.Size = new System.Drawing.Size(48, 18);
            this.chkImage.TabIndex = 41;
            this.chkImage.Text = "Bild";
            this.chkImage.UseVisualStyleBackColor = true;
            // 
            // chkTitle
            // 
            this.chkTitle.AutoSize = true;
            this.chkTitle.Checked = true;
            this.chkTitle.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkTitle.Enabled = false;
            this.chkTitle.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkTitle.LngId = 73;
            this.chkTitle.Location = new System.Drawing.Point(6, 21);
            this.chkTitle.Name = "chkTitle";
            this.chkTitle.Size = new System.Drawing.Size(52, 18);
            this.chkTitle.TabIndex = 38;
            this.chkTitle.Text = "Titel";
            this.chkTitle.UseVisualStyleBackColor = true;
            // 
            // chkPatFam
            // 
            this.chkPatFam.AutoSize = true;
            this.chkPatFam.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkPatFam.LngId = 159;
            this.chkPatFam.Location = new System.Drawing.Point(194, 22);
            this.chkPatFam.Name = "chkPatFam";
            this.chkPatFam.Size = new System.Drawing.Size(108, 18);
            this.chkPatFam.TabIndex = 37;
            this.chkPatFam.Text = "Patentfamilie";
            this.chkPatFam.UseVisualStyleBackColor = true;
            this.chkPatFam.CheckedChanged += new System.EventHandler(this.chkPatFam_CheckedChanged);
            // 
            // chkDescription
            // 
            this.chkDescription.AutoSize = true;
            this.chkDescription.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkDescription.LngId = 65;
            this.chkDescription.Location = new System.Drawing.Point(6, 117);
            this.chkDescription.Name = "chkDescription";
            this.chkDescription.Size = new System.Drawing.Size(111, 18);
            this.chkDescription.TabIndex = 36;
            this.chkDescription.Text = "Beschreibung";
            this.chkDescription.UseVisualStyleBackColor = true;
            // 
            // chkClaims
            // 
            this.chkClaims.AutoSize = true;
            this.chkClaims.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkClaims.LngId = 2235;
            this.chkClaims.Location = new System.Drawing.Point(6, 93);
            this.chkClaims.Name = "chkClaims";
            this.chkClaims.Size = new System.Drawing.Size(92, 18);
            this.chkClaims.TabIndex = 35;
            this.chkClaims.Text = "Ansprüche";
            this.chkClaims.UseVisualStyleBackColor = true;
            // 
            // chkIPC
            // 
            this.chkIPC.AutoSize = true;
            this.chkIPC.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkIPC.LngId = 1771;
            this.chkIPC.Location = new System.Drawing.Point(194, 93);
            this.chkIPC.Name = "chkIPC";
            this.chkIPC.Size = new System.Drawing.Size(48, 18);
            this.chkIPC.TabIndex = 34;
            this.chkIPC.Text = "IPC";
            this.chkIPC.UseVisualStyleBackColor = true;
            // 
            // chkDocNoLink
            // 
            this.chkDocNoLink.AutoSize = true;
            this.chkDocNoLink.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkDocNoLink.LngId = 2606;
            this.chkDocNoLink.Location = new System.Drawing.Point(194, 212);
            this.chkDocNoLink.Name = "chkDocNoLink";
            this.chkDocNoLink.Size = new System.Drawing.Size(175, 18);
            this.chkDocNoLink.TabIndex = 32;
            this.chkDocNoLink.Text = "Keinen Link exportieren";
            this.chkDocNoLink.UseVisualStyleBackColor = true;
            // 
            // chkFigures
            // 
            this.chkFigures.AutoSize = true;
            this.chkFigures.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkFigures.LngId = 2628;
            this.chkFigures.Location = new System.Drawing.Point(6, 141);
            this.chkFigures.Name = "chkFigures";
            this.chkFigures.Size = new System.Drawing.Size(87, 18);
            this.chkFigures.TabIndex = 15;
            this.chkFigures.Text = "Alle Bilder";
            this.chkFigures.UseVisualStyleBackColor = true;
            // 
            // chkAbst
            // 
            this.chkAbst.AutoSize = true;
            this.chkAbst.Checked = true;
            this.chkAbst.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkAbst.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkAbst.LngId = 81;
            this.chkAbst.Location = new System.Drawing.Point(6, 45);
            this.chkAbst.Name = "chkAbst";
            this.chkAbst.Size = new System.Drawing.Size(145, 18);
            this.chkAbst.TabIndex = 17;
            this.chkAbst.Text = "Zusammenfassung";
            this.chkAbst.UseVisualStyleBackColor = true;
            // 
            // chkLegalStat
            // 
            this.chkLegalStat.AutoSize = true;
            this.chkLegalStat.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkLegalStat.LngId = 72;
            this.chkLegalStat.Location = new System.Drawing.Point(194, 45);
            this.chkLegalStat.Name = "chkLegalStat";
            this.chkLegalStat.Size = new System.Drawing.Size(104, 18);
            this.chkLegalStat.TabIndex = 24;
            this.chkLegalStat.Text = "Rechtsstand";
            this.chkLegalStat.UseVisualStyleBackColor = true;
            // 
            // chkInv
            // 
            this.chkInv.AutoSize = true;
            this.chkInv.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkInv.LngId = 828;
            this.chkInv.Location = new System.Drawing.Point(6, 212);
            this.chkInv.Name = "chkInv";
            this.chkInv.Size = new System.Drawing.Size(75, 18);
            this.chkInv.TabIndex = 23;
            this.chkInv.Text = "Erfinder";
            this.chkInv.UseVisualStyleBackColor = true;
            // 
            // chkApp
            // 
            this.chkApp.AutoSize = true;
            this.chkApp.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkApp.LngId = 120;
            this.chkApp.Location = new System.Drawing.Point(6, 188);
            this.chkApp.Name = "chkApp";
            this.chkApp.Size = new System.Drawing.Size(85, 18);
            this.chkApp.TabIndex = 22;
            this.chkApp.Text = "Anmelder";
            this.chkApp.UseVisualStyleBackColor = true;
            // 
            // btnHelp
            // 
            this.btnHelp.AllowDrag = false;
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.BackColor = System.Drawing.SystemColors.Control;
            this.btnHelp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.btnHelp.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnHelp.ButtonText = "?";
            this.btnHelp.Checked = false;
            this.btnHelp.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnHelp.DrawEdge = true;
            this.btnHelp.FixedBackColor = System.Drawing.SystemColors.Control;
            this.btnHelp.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal;
            this.btnHelp.Font = new System.Drawing.Font("Verdana", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnHelp.ForeColor = System.Drawing.Color.Blue;
            this.btnHelp.GlowEnabled = false;
            this.btnHelp.Image = null;
            this.btnHelp.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left;
            this.btnHelp.LngId = 1995;
            this.btnHelp.Location = new System.Drawing.Point(445, 12);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.PaintBorder = true;
            this.btnHelp.ShowFocus = true;
            this.btnHelp.Size = new System.Drawing.Size(22, 20);
            this.btnHelp.TabIndex = 48;
            this.btnHelp.Text = "?";
            this.btnHelp.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnHelp.ToolTip = "";
            this.btnHelp.UseFixedBackColor = false;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // gbWordDetails
            // 
            this.gbWordDetails.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.gbWordDetails.Controls.Add(this.txtExportTitleInfo);
            this.gbWordDetails.Controls.Add(this.lblExportTitleInfo);
            this.gbWordDetails.Font = new System.Drawing.Font("Verdana", 9F);
            this.gbWordDetails.LngId = 0;
            this.gbWordDetails.Location = new System.Drawing.Point(10, 522);
            this.gbWordDetails.Name = "gbWordDetails";
            this.gbWordDetails.Size = new System.Drawing.Size(457, 77);
            this.gbWordDetails.TabIndex = 47;
            this.gbWordDetails.TabStop = false;
            // 
            // txtExportTitleInfo
            // 
            this.txtExportTitleInfo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtExportTitleInfo.AutomatikScrollManagment = true;
            this.txtExportTitleInfo.AutoUpdateLinks = true;
            this.txtExportTitleInfo.BackColor = System.Drawing.SystemColors.Window;
            this.txtExportTitleInfo.BorderColor = System.Drawing.Color.Gray;
            this.txtExportTitleInfo.DetectUrls = true;
            this.txtExportTitleInfo.DrawBorder = true;
            this.txtExportTitleInfo.HideSelection = false;
            this.txtExportTitleInfo.Location = new System.Drawing.Point(9, 44);
            this.txtExportTitleInfo.Multiline = true;
            this.txtExportTitleInfo.Name = "txtExportTitleInfo";
            this.txtExportTitleInfo.ReadOnly = false;
            this.txtExportTitleInfo.Rtf = "{\\rtf1\\ansi\\ansicpg1252\\deff0{\\fonttbl{\\f0\\fnil\\fcharset0 Verdana;}}\r\n\\viewkind4\\uc1\\pard\\lang1031\\f0\\fs18 export of manually selected patents\\par\r\n}\r\n";
            this.txtExportTitleInfo.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical;
            this.txtExportTitleInfo.ScrollPosition = 0;
            this.txtExportTitleInfo.SelectedRtf = "{\\rtf1\\ansi\\ansicpg1252\\deff0\\uc1 }\r\n";
            this.txtExportTitleInfo.SelectedText = "";
            this.txtExportTitleInfo.SelectionBackColor = System.Drawing.Color.White;
            this.txtExportTitleInfo.SelectionColor = System.Drawing.Color.Black;
            this.txtExportTitleInfo.SelectionFont = new System.Drawing.Font("Verdana", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtExportTitleInfo.SelectionLength = 0;
            this.txtExportTitleInfo.SelectionStart = 0;
            this.txtExportTitleInfo.SimpleSearchEnabled = false;
            this.txtExportTitleInfo.Size = new System.Drawing.Size(442, 27);
            this.txtExportTitleInfo.TabIndex = 8;
            this.txtExportTitleInfo.TextBoxWhiteBorder = 3;
            // 
            // lblExportTitleInfo
            // 
            this.lblExportTitleInfo.AutoSize = true;
            this.lblExportTitleInfo.Font = new System.Drawing.Font("Verdana", 9F);
            this.lblExportTitleInfo.LngId = 2627;
            this.lblExportTitleInfo.Location = new System.Drawing.Point(6, 19);
            this.lblExportTitleInfo.Name = "lblExportTitleInfo";
            this.lblExportTitleInfo.Size = new System.Drawing.Size(279, 14);
            this.lblExportTitleInfo.TabIndex = 7;
            this.lblExportTitleInfo.Text = "Titel des Exports (Erscheint in der Fußzeile)";
            // 
            // btnChkAll
            // 
            this.btnChkAll.AllowDrag = false;
            this.btnChkAll.BackColor = System.Drawing.SystemColors.Control;
            this.btnChkAll.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.btnChkAll.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnChkAll.ButtonText = "alle abwählen";
            this.btnChkAll.Checked = false;
            this.btnChkAll.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnChkAll.DrawEdge = true;
            this.btnChkAll.FixedBackColor = System.Drawing.SystemColors.Control;
            this.btnChkAll.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal;
            this.btnChkAll.Font = new System.Drawing.Font("Verdana", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnChkAll.GlowEnabled = false;
            this.btnChkAll.Image = null;
            this.btnChkAll.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left;
            this.btnChkAll.LngId = 2607;
            this.btnChkAll.Location = new System.Drawing.Point(10, 642);
            this.btnChkAll.Name = "btnChkAll";
            this.btnChkAll.PaintBorder = true;
            this.btnChkAll.ShowFocus = true;
            this.btnChkAll.Size = new System.Drawing.Size(115, 23);
            this.btnChkAll.TabIndex = 26;
            this.btnChkAll.Text = "Alle abwählen";
            this.btnChkAll.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnChkAll.ToolTip = "";
            this.btnChkAll.UseFixedBackColor = false;
            this.btnChkAll.Click += new System.EventHandler(this.btnChkAll_Click);
            // 
            // GroupBox2
            // 
            this.GroupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.GroupBox2.Controls.Add(this.ddbFlags);
            this.GroupBox2.Controls.Add(this.chkDocCmt);
            this.GroupBox2.Controls.Add(this.Label2);
            this.GroupBox2.Controls.Add(this.chkCorpAbst);
            this.GroupBox2.Controls.Add(this.lstAddFlds);
            this.GroupBox2.Font = new System.Drawing.Font("Verdana", 9F);
            this.GroupBox2.LngId = 2609;
            this.GroupBox2.Location = new System.Drawing.Point(10, 314);
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.Size = new System.Drawing.Size(457, 202);
            this.GroupBox2.TabIndex = 45;
            this.GroupBox2.TabStop = false;
            this.GroupBox2.Text = "Firmenspezifische Daten";
            // 
            // ddbFlags
            // 
            this.ddbFlags.AllowDrag = false;
            this.ddbFlags.BackColor = System.Drawing.SystemColors.Control;
            this.ddbFlags.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.ddbFlags.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.ddbFlags.ButtonText = "";
            this.ddbFlags.Checked = false;
            this.ddbFlags.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.CheckBox;
            this.ddbFlags.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.ddbFlags.DrawEdge = true;
            this.ddbFlags.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.DropDown;
            this.ddbFlags.FixedBackColor = System.Drawing.SystemColors.Control;
            this.ddbFlags.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal;
            this.ddbFlags.FixedText = false;
            this.ddbFlags.Font = new System.Drawing.Font("Verdana", 8F);
            this.ddbFlags.GlowEnabled = false;
            this.ddbFlags.Image = null;
            this.ddbFlags.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left;
            this.ddbFlags.ItemHeight = 20;
            this.ddbFlags.Location = new System.Drawing.Point(194, 49);
            this.ddbFlags.MinimumSize = new System.Drawing.Size(20, 20);
            this.ddbFlags.Name = "ddbFlags";
            this.ddbFlags.PaintBorder = true;
            this.ddbFlags.SelectedItem = "";
            this.ddbFlags.SelectedKey = "";
            this.ddbFlags.ShowArrow = false;
            this.ddbFlags.ShowCheck = false;
            this.ddbFlags.ShowFocus = true;
            this.ddbFlags.ShowImage = false;
            this.ddbFlags.Size = new System.Drawing.Size(175, 20);
            this.ddbFlags.TabIndex = 37;
            this.ddbFlags.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.ddbFlags.ToolTip = "";
            this.ddbFlags.UseFixedBackColor = false;
            // 
            // chkDocCmt
            // 
            this.chkDocCmt.AutoSize = true;
            this.chkDocCmt.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkDocCmt.LngId = 7094;
            this.chkDocCmt.Location = new System.Drawing.Point(194, 23);
            this.chkDocCmt.Name = "chkDocCmt";
            this.chkDocCmt.Size = new System.Drawing.Size(152, 18);
            this.chkDocCmt.TabIndex = 35;
            this.chkDocCmt.Text = "Status-Kommentare";
            this.chkDocCmt.UseVisualStyleBackColor = true;
            this.chkDocCmt.CheckedChanged += new System.EventHandler(this.chkDocCmt_CheckedChanged);
            // 
            // Label2
            // 
            this.Label2.AutoSize = true;
            this.Label2.Font = new System.Drawing.Font("Verdana", 9F);
            this.Label2.LngId = 1582;
            this.Label2.Location = new System.Drawing.Point(6, 49);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(121, 14);
            this.Label2.TabIndex = 34;
            this.Label2.Text = "Zusätzliche Felder";
            // 
            // chkCorpAbst
            // 
            this.chkCorpAbst.AutoSize = true;
            this.chkCorpAbst.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkCorpAbst.LngId = 1628;
            this.chkCorpAbst.Location = new System.Drawing.Point(7, 21);
            this.chkCorpAbst.Name = "chkCorpAbst";
            this.chkCorpAbst.Size = new System.Drawing.Size(120, 18);
            this.chkCorpAbst.TabIndex = 31;
            this.chkCorpAbst.Text = "Firmenabstract";
            this.chkCorpAbst.UseVisualStyleBackColor = true;
            // 
            // lstAddFlds
            // 
            this.lstAddFlds.AllowUserToAddRows = false;
            this.lstAddFlds.AllowUserToDeleteRows = false;
            this.lstAddFlds.AllowUserToResizeRows = false;
            this.lstAddFlds.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.lstAddFlds.AutoResizeCols = true;
            this.lstAddFlds.BackgroundColor = System.Drawing.Color.White;
            this.lstAddFlds.BorderColor = System.Drawing.Color.Gray;
            this.lstAddFlds.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lstAddFlds.ColorGradientSelection = true;
            this.lstAddFlds.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.lstAddFlds.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colChk,
            this.colAddFldName});
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Verdana", 9F);
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.lstAddFlds.DefaultCellStyle = dataGridViewCellStyle1;
            this.lstAddFlds.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.lstAddFlds.GridColor = System.Drawing.Color.White;
            this.lstAddFlds.Location = new System.Drawing.Point(6, 70);
            this.lstAddFlds.MultiSelect = false;
            this.lstAddFlds.Name = "lstAddFlds";
            this.lstAddFlds.ResizeColumn = 4;
            this.lstAddFlds.RowHeadersVisible = false;
            this.lstAddFlds.RowHeight = 22;
            this.lstAddFlds.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.lstAddFlds.ScrollPosition = 0;
            this.lstAddFlds.SelectedKeys = ((System.Collections.ArrayList)(resources.GetObject("lstAddFlds.SelectedKeys")));
            this.lstAddFlds.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.lstAddFlds.ShowSubText = false;
            this.lstAddFlds.Size = new System.Drawing.Size(443, 126);
            this.lstAddFlds.SubTextEndColumn = 0;
            this.lstAddFlds.SubTextHeight = 0;
            this.lstAddFlds.SubTextMultiline = false;
            this.lstAddFlds.SubTextPositionY = 0;
            this.lstAddFlds.SubTextStartColumn = 0;
            this.lstAddFlds.TabIndex = 33;
            this.lstAddFlds.VariantRowMarking = false;
            // 
            // colChk
            // 
            this.colChk.HeaderText = "";
            this.colChk.Name = "colChk";
            this.colChk.Width = 50;
            // 
            // colAddFldName
            // 
            this.colAddFldName.Name = "colAddFldName";
            this.colAddFldName.ReadOnly = true;
            this.colAddFldName.Width = 392;
            // 
            // chkPdfLink
            // 
            this.chkPdfLink.AutoSize = true;
            this.chkPdfLink.Font = new System.Drawing.Font("Verdana", 9F);
            this.chkPdfLink.LngId = 0;
            this.chkPdfLink.Location = new System.Drawing.Point(194, 141);
            this.chkPdfLink.Name = "chkPdfLink";
            this.chkPdfLink.Size = new System.Drawing.Size(80, 18);
            this.chkPdfLink.TabIndex = 47;
            this.chkPdfLink.Text = "PDF-Link";
            this.chkPdfLink.UseVisualStyleBackColor = true;
            // 
            // FormExportSetting
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(477, 702);
            this.Controls.Add(this.gbExportDetails);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.gbWordDetails);
            this.Controls.Add(this.btnChkAll);
            this.Controls.Add(this.Panel2);
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.GroupBox2);
            this.Font = new System.Drawing.Font("Verdana", 9F);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(400, 630);
            this.Name = "FormExportSetting";
            this.Text = "WordExportSetting";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormExportSetting_FormClosing);
            this.Load += new System.EventHandler(this.FormExportSetting_Load);
            this.Panel2.ResumeLayout(false);
            this.Panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.btnTemplate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnFamilyView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnCancel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnOk)).EndInit();
            this.gbExportDetails.ResumeLayout(false);
            this.gbExportDetails.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMaxPatfamCnt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnHelp)).EndInit();
            this.gbWordDetails.ResumeLayout(false);
            this.gbWordDetails.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnChkAll)).EndInit();
            this.GroupBox2.ResumeLayout(false);
            this.GroupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ddbFlags)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lstAddFlds)).EndInit();
            this.ResumeLayout(false);
        }

        internal LngSelect.LocalisedControls.CheckBox chkCpc;
        internal LngSelect.LocalisedControls.SipSimpleButton btnTemplate;
        internal System.Windows.Forms.Timer tmrProgressRefresh;
        internal LngSelect.LocalisedControls.SipSimpleButton btnHelp;
        internal LngSelect.LocalisedControls.GroupBox gbWordDetails;
        internal IxsaLix.Controls.SipFlatTextBox txtExportTitleInfo;
        internal LngSelect.LocalisedControls.Label lblExportTitleInfo;
        internal LngSelect.LocalisedControls.CheckBox chkEnableHighlighting;
        internal LngSelect.LocalisedControls.SipSimpleButton btnChkAll;
        internal LngSelect.LocalisedControls.GroupBox GroupBox2;
        internal LngSelect.LocalisedControls.CheckBox chkDocCmt;
        internal LngSelect.LocalisedControls.Label Label2;
        internal LngSelect.LocalisedControls.CheckBox chkCorpAbst;
        internal IxsaLix.Controls.SipExtendedView lstAddFlds;
        internal System.Windows.Forms.DataGridViewCheckBoxColumn colChk;
        internal System.Windows.Forms.DataGridViewTextBoxColumn colAddFldName;
        internal System.Windows.Forms.Panel Panel2;
        internal LngSelect.LocalisedControls.SipSimpleButton btnFamilyView;
        internal LngSelect.LocalisedControls.Label lblInfo;
        internal System.Windows.Forms.Panel Panel1;
        internal IxsaLix.Controls.SipProgressBar progBar;
        internal LngSelect.LocalisedControls.SipSimpleButton btnCancel;
        internal LngSelect.LocalisedControls.SipSimpleButton btnOk;
        internal LngSelect.LocalisedControls.GroupBox gbExportDetails;
        private LngSelect.LocalisedControls.CheckBox chkDirectory;
        internal System.Windows.Forms.NumericUpDown nudMaxPatfamCnt;
        internal LngSelect.LocalisedControls.Label Label1;
        internal LngSelect.LocalisedControls.CheckBox chkImage;
        internal LngSelect.LocalisedControls.CheckBox chkTitle;
        internal LngSelect.LocalisedControls.CheckBox chkPatFam;
        internal LngSelect.LocalisedControls.CheckBox chkDescription;
        internal LngSelect.LocalisedControls.CheckBox chkClaims;
        internal LngSelect.LocalisedControls.CheckBox chkIPC;
        internal LngSelect.LocalisedControls.CheckBox chkDocNoLink;
        internal LngSelect.LocalisedControls.CheckBox chkFigures;
        internal LngSelect.LocalisedControls.CheckBox chkAbst;
        internal LngSelect.LocalisedControls.CheckBox chkLegalStat;
        internal LngSelect.LocalisedControls.CheckBox chkInv;
        internal LngSelect.LocalisedControls.CheckBox chkApp;
        private IxsaLix.Controls.SipDropDownButton ddbFlags;
        internal LngSelect.LocalisedControls.CheckBox chkPdfLink;
        private System.ComponentModel.IContainer components;
    }
}
