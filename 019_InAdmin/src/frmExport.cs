/*
 * A dialog for editing export settings. On Load it copies the static fields of Export, plus
 * Person.format and Group.format, into its controls. On Ok it writes them back, but only when the
 * checks pass. Clicking a variable label inserts that placeholder into the user or group format
 * box, and every edit of either box re-renders a preview through a sample person and group that
 * Load fills in. Choosing tree or csv swaps the file extension between .txt and .csv, shows or
 * hides the csv options and resizes the window.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using SipServerComm;

namespace InAdmin
{
	public class frmExport : System.Windows.Forms.Form
	{
		/// <summary>
		/// Static, so one sample group is shared by every instance of the dialog; Load creates it
		/// only while null and then overwrites its fields each time.
		/// </summary>
		private static Group exampleGroup;
		/// <summary>
		/// Static sample person for the user preview, kept alive the same way as exampleGroup.
		/// </summary>
		private static Person samplePerson;
		private System.Windows.Forms.GroupBox gbFileName;
		private System.Windows.Forms.Button cmdChangeFileName;
		private System.Windows.Forms.TextBox txtFileName;
		private System.Windows.Forms.CheckBox cbExportAdmin;
		private System.Windows.Forms.GroupBox gbExport;
		private System.Windows.Forms.CheckBox cbExportView;
		private System.Windows.Forms.CheckBox cbExportRead;
		private System.Windows.Forms.CheckBox cbExportAssign;
		private System.Windows.Forms.CheckBox cbExportWrite;
		private System.Windows.Forms.TextBox txtUsrVarFormat;
		private System.Windows.Forms.GroupBox gbFormat;
		private System.Windows.Forms.Label lblUsrExportVars;
		private System.Windows.Forms.GroupBox gbCsv;
		private System.Windows.Forms.Label lblSeperator;
		private System.Windows.Forms.TextBox txtSeperator;
		private System.Windows.Forms.CheckBox cbInheritAdmin;
		private System.Windows.Forms.Label lblUsrFormatPreview;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.CheckBox cbInheritView;
		private System.Windows.Forms.CheckBox cbInheritRead;
		private System.Windows.Forms.CheckBox cbInheritAssign;
		private System.Windows.Forms.CheckBox cbInheritWrite;
		private System.Windows.Forms.Label lblUsrVarName;
		private System.Windows.Forms.Label lblUsrVarMailDomain;
		private System.Windows.Forms.Label lblUsrVarMailName;
		private System.Windows.Forms.Label lblUsrVarEMail;
		private System.Windows.Forms.Label lblUsrVarSName;
		private System.Windows.Forms.Label lblUsrVarNName;
		private System.Windows.Forms.Label lblUsrVarId;
		private System.Windows.Forms.GroupBox gbExportAs;
		private System.Windows.Forms.RadioButton rbCsv;
		private System.Windows.Forms.RadioButton rbTree;
		private System.Windows.Forms.Button cmdAccept;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.ToolTip toolTip;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox txtStringQuot;
		private System.Windows.Forms.RadioButton rbGrpUsr;
		private System.Windows.Forms.RadioButton rbSgtUsrPerm;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox txtMaxViewer;
		private System.Windows.Forms.CheckBox cbShowGrp;
		private System.Windows.Forms.CheckBox cbShowUsr;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.TextBox txtGrpVarFormat;
		private System.Windows.Forms.Label lblUsrVarGroup;
		private System.Windows.Forms.Label lblGrpVarOwner;
		private System.Windows.Forms.Label lblGrpVarNme;
		private System.Windows.Forms.Label lblGrpVarId;
		private System.Windows.Forms.Label lblGrpExportVars;
		private System.Windows.Forms.Label lblGrpFormatPreview;
		private System.Windows.Forms.Label lblGrpVarMemberCnt;
		private System.Windows.Forms.Label lblGrpVarMember;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public frmExport()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmExport));
			this.gbFileName = new System.Windows.Forms.GroupBox();
			this.cmdChangeFileName = new System.Windows.Forms.Button();
			this.txtFileName = new System.Windows.Forms.TextBox();
			this.cbExportAdmin = new System.Windows.Forms.CheckBox();
			this.gbExport = new System.Windows.Forms.GroupBox();
			this.label3 = new System.Windows.Forms.Label();
			this.txtMaxViewer = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.cbInheritView = new System.Windows.Forms.CheckBox();
			this.cbInheritRead = new System.Windows.Forms.CheckBox();
			this.cbInheritAssign = new System.Windows.Forms.CheckBox();
			this.cbInheritWrite = new System.Windows.Forms.CheckBox();
			this.cbInheritAdmin = new System.Windows.Forms.CheckBox();
			this.cbExportView = new System.Windows.Forms.CheckBox();
			this.cbExportRead = new System.Windows.Forms.CheckBox();
			this.cbExportAssign = new System.Windows.Forms.CheckBox();
			this.cbExportWrite = new System.Windows.Forms.CheckBox();
			this.txtUsrVarFormat = new System.Windows.Forms.TextBox();
			this.gbFormat = new System.Windows.Forms.GroupBox();
			this.lblUsrVarGroup = new System.Windows.Forms.Label();
			this.cbShowUsr = new System.Windows.Forms.CheckBox();
			this.lblUsrVarMailDomain = new System.Windows.Forms.Label();
			this.lblUsrVarMailName = new System.Windows.Forms.Label();
			this.lblUsrVarEMail = new System.Windows.Forms.Label();
			this.lblUsrVarSName = new System.Windows.Forms.Label();
			this.lblUsrVarNName = new System.Windows.Forms.Label();
			this.lblUsrVarId = new System.Windows.Forms.Label();
			this.lblUsrVarName = new System.Windows.Forms.Label();
			this.lblUsrFormatPreview = new System.Windows.Forms.Label();
			this.lblUsrExportVars = new System.Windows.Forms.Label();
			this.gbCsv = new System.Windows.Forms.GroupBox();
			this.label2 = new System.Windows.Forms.Label();
			this.txtStringQuot = new System.Windows.Forms.TextBox();
			this.rbGrpUsr = new System.Windows.Forms.RadioButton();
			this.rbSgtUsrPerm = new System.Windows.Forms.RadioButton();
			this.lblSeperator = new System.Windows.Forms.Label();
			this.txtSeperator = new System.Windows.Forms.TextBox();
			this.gbExportAs = new System.Windows.Forms.GroupBox();
			this.rbCsv = new System.Windows.Forms.RadioButton();
			this.rbTree = new System.Windows.Forms.RadioButton();
			this.cmdAccept = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.toolTip = new System.Windows.Forms.ToolTip(this.components);
			this.lblGrpFormatPreview = new System.Windows.Forms.Label();
			this.lblGrpVarId = new System.Windows.Forms.Label();
			this.lblGrpVarNme = new System.Windows.Forms.Label();
			this.lblGrpVarOwner = new System.Windows.Forms.Label();
			this.lblGrpVarMember = new System.Windows.Forms.Label();
			this.lblGrpVarMemberCnt = new System.Windows.Forms.Label();
			this.cbShowGrp = new System.Windows.Forms.CheckBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.lblGrpExportVars = new System.Windows.Forms.Label();
			this.txtGrpVarFormat = new System.Windows.Forms.TextBox();
			this.gbFileName.SuspendLayout();
			this.gbExport.SuspendLayout();
			this.gbFormat.SuspendLayout();
			this.gbCsv.SuspendLayout();
			this.gbExportAs.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// gbFileName
			// 
			this.gbFileName.Controls.Add(this.cmdChangeFileName);
			this.gbFileName.Controls.Add(this.txtFileName);
			this.gbFileName.Location = new System.Drawing.Point(12, 12);
			this.gbFileName.Name = "gbFileName";
			this.gbFileName.Size = new System.Drawing.Size(422, 54);
			this.gbFileName.TabIndex = 0;
			this.gbFileName.TabStop = false;
			this.gbFileName.Text = "file";
			// 
			// cmdChangeFileName
			// 
			this.cmdChangeFileName.Location = new System.Drawing.Point(364, 19);
			this.cmdChangeFileName.Name = "cmdChangeFileName";
			this.cmdChangeFileName.Size = new System.Drawing.Size(52, 20);
			this.cmdChangeFileName.TabIndex = 1;
			this.cmdChangeFileName.Text = "...";
			this.cmdChangeFileName.UseVisualStyleBackColor = true;
			this.cmdChangeFileName.Click += new System.EventHandler(this.cmdChangeFileName_Click);
			// 
			// txtFileName
			// 
			this.txtFileName.Location = new System.Drawing.Point(6, 19);
			this.txtFileName.Name = "txtFileName";
			this.txtFileName.Size = new System.Drawing.Size(352, 20);
			this.txtFileName.TabIndex = 0;
			// 
			// cbExportAdmin
			// 
			this.cbExportAdmin.AutoSize = true;
			this.cbExportAdmin.Checked = true;
			this.cbExportAdmin.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbExportAdmin.Location = new System.Drawing.Point(6, 44);
			this.cbExportAdmin.Name = "cbExportAdmin";
			this.cbExportAdmin.Size = new System.Drawing.Size(54, 17);
			this.cbExportAdmin.TabIndex = 1;
			this.cbExportAdmin.Text = "admin";
			this.cbExportAdmin.UseVisualStyleBackColor = true;
			// 
			// gbExport
			// 
			this.gbExport.Controls.Add(this.label3);
			this.gbExport.Controls.Add(this.txtMaxViewer);
			this.gbExport.Controls.Add(this.label1);
			this.gbExport.Controls.Add(this.cbInheritView);
			this.gbExport.Controls.Add(this.cbInheritRead);
			this.gbExport.Controls.Add(this.cbInheritAssign);
			this.gbExport.Controls.Add(this.cbInheritWrite);
			this.gbExport.Controls.Add(this.cbInheritAdmin);
			this.gbExport.Controls.Add(this.cbExportView);
			this.gbExport.Controls.Add(this.cbExportRead);
			this.gbExport.Controls.Add(this.cbExportAssign);
			this.gbExport.Controls.Add(this.cbExportWrite);
			this.gbExport.Controls.Add(this.cbExportAdmin);
			this.gbExport.Location = new System.Drawing.Point(12, 72);
			this.gbExport.Name = "gbExport";
			this.gbExport.Size = new System.Drawing.Size(108, 209);
			this.gbExport.TabIndex = 2;
			this.gbExport.TabStop = false;
			this.gbExport.Text = "permissions";
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(22, 160);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(26, 13);
			this.label3.TabIndex = 13;
			this.label3.Text = "max";
			// 
			// txtMaxViewer
			// 
			this.txtMaxViewer.Location = new System.Drawing.Point(54, 157);
			this.txtMaxViewer.Name = "txtMaxViewer";
			this.txtMaxViewer.Size = new System.Drawing.Size(44, 20);
			this.txtMaxViewer.TabIndex = 12;
			this.txtMaxViewer.Text = "2000";
			this.txtMaxViewer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.toolTip.SetToolTip(this.txtMaxViewer, resources.GetString("txtMaxViewer.ToolTip"));
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(51, 24);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(47, 13);
			this.label1.TabIndex = 11;
			this.label1.Text = "inherited";
			// 
			// cbInheritView
			// 
			this.cbInheritView.AutoSize = true;
			this.cbInheritView.Location = new System.Drawing.Point(83, 137);
			this.cbInheritView.Name = "cbInheritView";
			this.cbInheritView.Size = new System.Drawing.Size(15, 14);
			this.cbInheritView.TabIndex = 10;
			this.cbInheritView.UseVisualStyleBackColor = true;
			// 
			// cbInheritRead
			// 
			this.cbInheritRead.AutoSize = true;
			this.cbInheritRead.Location = new System.Drawing.Point(83, 114);
			this.cbInheritRead.Name = "cbInheritRead";
			this.cbInheritRead.Size = new System.Drawing.Size(15, 14);
			this.cbInheritRead.TabIndex = 9;
			this.cbInheritRead.UseVisualStyleBackColor = true;
			// 
			// cbInheritAssign
			// 
			this.cbInheritAssign.AutoSize = true;
			this.cbInheritAssign.Location = new System.Drawing.Point(83, 91);
			this.cbInheritAssign.Name = "cbInheritAssign";
			this.cbInheritAssign.Size = new System.Drawing.Size(15, 14);
			this.cbInheritAssign.TabIndex = 8;
			this.cbInheritAssign.UseVisualStyleBackColor = true;
			// 
			// cbInheritWrite
			// 
			this.cbInheritWrite.AutoSize = true;
			this.cbInheritWrite.Location = new System.Drawing.Point(83, 68);
			this.cbInheritWrite.Name = "cbInheritWrite";
			this.cbInheritWrite.Size = new System.Drawing.Size(15, 14);
			this.cbInheritWrite.TabIndex = 7;
			this.cbInheritWrite.UseVisualStyleBackColor = true;
			// 
			// cbInheritAdmin
			// 
			this.cbInheritAdmin.AutoSize = true;
			this.cbInheritAdmin.Location = new System.Drawing.Point(83, 45);
			this.cbInheritAdmin.Name = "cbInheritAdmin";
			this.cbInheritAdmin.Size = new System.Drawing.Size(15, 14);
			this.cbInheritAdmin.TabIndex = 6;
			this.cbInheritAdmin.UseVisualStyleBackColor = true;
			// 
			// cbExportView
			// 
			this.cbExportView.AutoSize = true;
			this.cbExportView.Checked = true;
			this.cbExportView.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbExportView.Location = new System.Drawing.Point(6, 136);
			this.cbExportView.Name = "cbExportView";
			this.cbExportView.Size = new System.Drawing.Size(48, 17);
			this.cbExportView.TabIndex = 5;
			this.cbExportView.Text = "view";
			this.cbExportView.UseVisualStyleBackColor = true;
			// 
			// cbExportRead
			// 
			this.cbExportRead.AutoSize = true;
			this.cbExportRead.Checked = true;
			this.cbExportRead.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbExportRead.Location = new System.Drawing.Point(6, 113);
			this.cbExportRead.Name = "cbExportRead";
			this.cbExportRead.Size = new System.Drawing.Size(47, 17);
			this.cbExportRead.TabIndex = 4;
			this.cbExportRead.Text = "read";
			this.cbExportRead.UseVisualStyleBackColor = true;
			// 
			// cbExportAssign
			// 
			this.cbExportAssign.AutoSize = true;
			this.cbExportAssign.Checked = true;
			this.cbExportAssign.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbExportAssign.Location = new System.Drawing.Point(6, 90);
			this.cbExportAssign.Name = "cbExportAssign";
			this.cbExportAssign.Size = new System.Drawing.Size(56, 17);
			this.cbExportAssign.TabIndex = 3;
			this.cbExportAssign.Text = "assign";
			this.cbExportAssign.UseVisualStyleBackColor = true;
			// 
			// cbExportWrite
			// 
			this.cbExportWrite.AutoSize = true;
			this.cbExportWrite.Checked = true;
			this.cbExportWrite.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbExportWrite.Location = new System.Drawing.Point(6, 67);
			this.cbExportWrite.Name = "cbExportWrite";
			this.cbExportWrite.Size = new System.Drawing.Size(48, 17);
			this.cbExportWrite.TabIndex = 2;
			this.cbExportWrite.Text = "write";
			this.cbExportWrite.UseVisualStyleBackColor = true;
			// 
			// txtUsrVarFormat
			// 
			this.txtUsrVarFormat.Location = new System.Drawing.Point(6, 42);
			this.txtUsrVarFormat.Name = "txtUsrVarFormat";
			this.txtUsrVarFormat.Size = new System.Drawing.Size(402, 20);
			this.txtUsrVarFormat.TabIndex = 3;
			this.txtUsrVarFormat.Text = "%NNAME%,%SNAME% ";
			this.txtUsrVarFormat.TextChanged += new System.EventHandler(this.txtExportFormat_TextChanged);
			// 
			// gbFormat
			// 
			this.gbFormat.Controls.Add(this.lblUsrVarGroup);
			this.gbFormat.Controls.Add(this.cbShowUsr);
			this.gbFormat.Controls.Add(this.lblUsrVarMailDomain);
			this.gbFormat.Controls.Add(this.lblUsrVarMailName);
			this.gbFormat.Controls.Add(this.lblUsrVarEMail);
			this.gbFormat.Controls.Add(this.lblUsrVarSName);
			this.gbFormat.Controls.Add(this.lblUsrVarNName);
			this.gbFormat.Controls.Add(this.lblUsrVarId);
			this.gbFormat.Controls.Add(this.lblUsrVarName);
			this.gbFormat.Controls.Add(this.lblUsrFormatPreview);
			this.gbFormat.Controls.Add(this.lblUsrExportVars);
			this.gbFormat.Controls.Add(this.txtUsrVarFormat);
			this.gbFormat.Location = new System.Drawing.Point(126, 72);
			this.gbFormat.Name = "gbFormat";
			this.gbFormat.Size = new System.Drawing.Size(414, 141);
			this.gbFormat.TabIndex = 4;
			this.gbFormat.TabStop = false;
			this.gbFormat.Text = "username format";
			// 
			// lblUsrVarGroup
			// 
			this.lblUsrVarGroup.AutoSize = true;
			this.lblUsrVarGroup.Location = new System.Drawing.Point(274, 105);
			this.lblUsrVarGroup.Name = "lblUsrVarGroup";
			this.lblUsrVarGroup.Size = new System.Drawing.Size(62, 13);
			this.lblUsrVarGroup.TabIndex = 14;
			this.lblUsrVarGroup.Text = "%GROUP%";
			this.toolTip.SetToolTip(this.lblUsrVarGroup, "user prename (click to use)");
			this.lblUsrVarGroup.Click += new System.EventHandler(this.lblVarGroup_Click);
			// 
			// cbShowUsr
			// 
			this.cbShowUsr.AutoSize = true;
			this.cbShowUsr.Checked = true;
			this.cbShowUsr.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbShowUsr.Location = new System.Drawing.Point(6, 19);
			this.cbShowUsr.Name = "cbShowUsr";
			this.cbShowUsr.Size = new System.Drawing.Size(86, 17);
			this.cbShowUsr.TabIndex = 13;
			this.cbShowUsr.Text = "Export Users";
			this.cbShowUsr.UseVisualStyleBackColor = true;
			// 
			// lblUsrVarMailDomain
			// 
			this.lblUsrVarMailDomain.AutoSize = true;
			this.lblUsrVarMailDomain.Location = new System.Drawing.Point(141, 119);
			this.lblUsrVarMailDomain.Name = "lblUsrVarMailDomain";
			this.lblUsrVarMailDomain.Size = new System.Drawing.Size(91, 13);
			this.lblUsrVarMailDomain.TabIndex = 12;
			this.lblUsrVarMailDomain.Text = "%MAILDOMAIN%";
			this.toolTip.SetToolTip(this.lblUsrVarMailDomain, "user e-mail domain without the user name (click to use)");
			this.lblUsrVarMailDomain.Click += new System.EventHandler(this.lblVarMailDomain_Click);
			// 
			// lblUsrVarMailName
			// 
			this.lblUsrVarMailName.AutoSize = true;
			this.lblUsrVarMailName.Location = new System.Drawing.Point(141, 104);
			this.lblUsrVarMailName.Name = "lblUsrVarMailName";
			this.lblUsrVarMailName.Size = new System.Drawing.Size(79, 13);
			this.lblUsrVarMailName.TabIndex = 11;
			this.lblUsrVarMailName.Text = "%MAILNAME%";
			this.toolTip.SetToolTip(this.lblUsrVarMailName, "user e-mail adress without domain (click to use)");
			this.lblUsrVarMailName.Click += new System.EventHandler(this.lblVarMailName_Click);
			// 
			// lblUsrVarEMail
			// 
			this.lblUsrVarEMail.AutoSize = true;
			this.lblUsrVarEMail.Location = new System.Drawing.Point(141, 91);
			this.lblUsrVarEMail.Name = "lblUsrVarEMail";
			this.lblUsrVarEMail.Size = new System.Drawing.Size(55, 13);
			this.lblUsrVarEMail.TabIndex = 10;
			this.lblUsrVarEMail.Text = "%EMAIL%";
			this.toolTip.SetToolTip(this.lblUsrVarEMail, "user email adress (click to use)");
			this.lblUsrVarEMail.Click += new System.EventHandler(this.lblVarEMail_Click);
			// 
			// lblUsrVarSName
			// 
			this.lblUsrVarSName.AutoSize = true;
			this.lblUsrVarSName.Location = new System.Drawing.Point(6, 119);
			this.lblUsrVarSName.Name = "lblUsrVarSName";
			this.lblUsrVarSName.Size = new System.Drawing.Size(61, 13);
			this.lblUsrVarSName.TabIndex = 9;
			this.lblUsrVarSName.Text = "%SNAME%";
			this.toolTip.SetToolTip(this.lblUsrVarSName, "user prename (click to use)");
			this.lblUsrVarSName.Click += new System.EventHandler(this.lblVarSName_Click);
			// 
			// lblUsrVarNName
			// 
			this.lblUsrVarNName.AutoSize = true;
			this.lblUsrVarNName.Location = new System.Drawing.Point(6, 104);
			this.lblUsrVarNName.Name = "lblUsrVarNName";
			this.lblUsrVarNName.Size = new System.Drawing.Size(62, 13);
			this.lblUsrVarNName.TabIndex = 8;
			this.lblUsrVarNName.Text = "%NNAME%";
			this.toolTip.SetToolTip(this.lblUsrVarNName, "user name (click to use)");
			this.lblUsrVarNName.Click += new System.EventHandler(this.lblVarNName_Click);
			// 
			// lblUsrVarId
			// 
			this.lblUsrVarId.AutoSize = true;
			this.lblUsrVarId.Location = new System.Drawing.Point(274, 92);
			this.lblUsrVarId.Name = "lblUsrVarId";
			this.lblUsrVarId.Size = new System.Drawing.Size(34, 13);
			this.lblUsrVarId.TabIndex = 7;
			this.lblUsrVarId.Text = "%ID%";
			this.toolTip.SetToolTip(this.lblUsrVarId, "userid (click to use)");
			this.lblUsrVarId.Click += new System.EventHandler(this.lblVarId_Click);
			// 
			// lblUsrVarName
			// 
			this.lblUsrVarName.AutoSize = true;
			this.lblUsrVarName.Location = new System.Drawing.Point(6, 91);
			this.lblUsrVarName.Name = "lblUsrVarName";
			this.lblUsrVarName.Size = new System.Drawing.Size(54, 13);
			this.lblUsrVarName.TabIndex = 6;
			this.lblUsrVarName.Text = "%NAME%";
			this.toolTip.SetToolTip(this.lblUsrVarName, "username (click to use)");
			this.lblUsrVarName.Click += new System.EventHandler(this.lblVarName_Click);
			// 
			// lblUsrFormatPreview
			// 
			this.lblUsrFormatPreview.AutoSize = true;
			this.lblUsrFormatPreview.Location = new System.Drawing.Point(6, 65);
			this.lblUsrFormatPreview.Name = "lblUsrFormatPreview";
			this.lblUsrFormatPreview.Size = new System.Drawing.Size(115, 13);
			this.lblUsrFormatPreview.TabIndex = 5;
			this.lblUsrFormatPreview.Text = "preview: albert.einstein";
			this.toolTip.SetToolTip(this.lblUsrFormatPreview, "this is how the usernames will look like");
			// 
			// lblUsrExportVars
			// 
			this.lblUsrExportVars.AutoSize = true;
			this.lblUsrExportVars.Location = new System.Drawing.Point(6, 78);
			this.lblUsrExportVars.Name = "lblUsrExportVars";
			this.lblUsrExportVars.Size = new System.Drawing.Size(102, 13);
			this.lblUsrExportVars.TabIndex = 4;
			this.lblUsrExportVars.Text = "supported variables:";
			// 
			// gbCsv
			// 
			this.gbCsv.Controls.Add(this.label2);
			this.gbCsv.Controls.Add(this.txtStringQuot);
			this.gbCsv.Controls.Add(this.rbGrpUsr);
			this.gbCsv.Controls.Add(this.rbSgtUsrPerm);
			this.gbCsv.Controls.Add(this.lblSeperator);
			this.gbCsv.Controls.Add(this.txtSeperator);
			this.gbCsv.Location = new System.Drawing.Point(12, 350);
			this.gbCsv.Name = "gbCsv";
			this.gbCsv.Size = new System.Drawing.Size(528, 84);
			this.gbCsv.TabIndex = 5;
			this.gbCsv.TabStop = false;
			this.gbCsv.Text = "csv";
			this.gbCsv.Visible = false;
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(425, 45);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(32, 13);
			this.label2.TabIndex = 11;
			this.label2.Text = "string";
			// 
			// txtStringQuot
			// 
			this.txtStringQuot.Location = new System.Drawing.Point(463, 42);
			this.txtStringQuot.Name = "txtStringQuot";
			this.txtStringQuot.Size = new System.Drawing.Size(53, 20);
			this.txtStringQuot.TabIndex = 10;
			this.txtStringQuot.Text = "\"";
			// 
			// rbGrpUsr
			// 
			this.rbGrpUsr.AutoSize = true;
			this.rbGrpUsr.Location = new System.Drawing.Point(6, 42);
			this.rbGrpUsr.Name = "rbGrpUsr";
			this.rbGrpUsr.Size = new System.Drawing.Size(81, 17);
			this.rbGrpUsr.TabIndex = 9;
			this.rbGrpUsr.Text = "group - user";
			this.rbGrpUsr.UseVisualStyleBackColor = true;
			// 
			// rbSgtUsrPerm
			// 
			this.rbSgtUsrPerm.AutoSize = true;
			this.rbSgtUsrPerm.Checked = true;
			this.rbSgtUsrPerm.Location = new System.Drawing.Point(6, 19);
			this.rbSgtUsrPerm.Name = "rbSgtUsrPerm";
			this.rbSgtUsrPerm.Size = new System.Drawing.Size(157, 17);
			this.rbSgtUsrPerm.TabIndex = 8;
			this.rbSgtUsrPerm.TabStop = true;
			this.rbSgtUsrPerm.Text = "segments - user - permission";
			this.rbSgtUsrPerm.UseVisualStyleBackColor = true;
			// 
			// lblSeperator
			// 
			this.lblSeperator.AutoSize = true;
			this.lblSeperator.Location = new System.Drawing.Point(406, 22);
			this.lblSeperator.Name = "lblSeperator";
			this.lblSeperator.Size = new System.Drawing.Size(51, 13);
			this.lblSeperator.TabIndex = 7;
			this.lblSeperator.Text = "seperator";
			// 
			// txtSeperator
			// 
			this.txtSeperator.Location = new System.Drawing.Point(463, 19);
			this.txtSeperator.Name = "txtSeperator";
			this.txtSeperator.Size = new System.Drawing.Size(53, 20);
			this.txtSeperator.TabIndex = 6;
			this.txtSeperator.Text = ",";
			// 
			// gbExportAs
			// 
			this.gbExportAs.Controls.Add(this.rbCsv);
			this.gbExportAs.Controls.Add(this.rbTree);
			this.gbExportAs.Location = new System.Drawing.Point(12, 287);
			this.gbExportAs.Name = "gbExportAs";
			this.gbExportAs.Size = new System.Drawing.Size(108, 57);
			this.gbExportAs.TabIndex = 6;
			this.gbExportAs.TabStop = false;
			this.gbExportAs.Text = "export as";
			// 
			// rbCsv
			// 
			this.rbCsv.AutoSize = true;
			this.rbCsv.Location = new System.Drawing.Point(56, 19);
			this.rbCsv.Name = "rbCsv";
			this.rbCsv.Size = new System.Drawing.Size(42, 17);
			this.rbCsv.TabIndex = 1;
			this.rbCsv.Text = "csv";
			this.toolTip.SetToolTip(this.rbCsv, "generats a comma seperated output which can be imported into other programs easel" +
					"y");
			this.rbCsv.UseVisualStyleBackColor = true;
			this.rbCsv.CheckedChanged += new System.EventHandler(this.rbCsv_CheckedChanged);
			// 
			// rbTree
			// 
			this.rbTree.AutoSize = true;
			this.rbTree.Checked = true;
			this.rbTree.Location = new System.Drawing.Point(6, 19);
			this.rbTree.Name = "rbTree";
			this.rbTree.Size = new System.Drawing.Size(43, 17);
			this.rbTree.TabIndex = 0;
			this.rbTree.TabStop = true;
			this.rbTree.Text = "tree";
			this.toolTip.SetToolTip(this.rbTree, "generates a tree-like output by indenting subitems");
			this.rbTree.UseVisualStyleBackColor = true;
			this.rbTree.CheckedChanged += new System.EventHandler(this.rbTree_CheckedChanged);
			// 
			// cmdAccept
			// 
			this.cmdAccept.Location = new System.Drawing.Point(440, 12);
			this.cmdAccept.Name = "cmdAccept";
			this.cmdAccept.Size = new System.Drawing.Size(100, 26);
			this.cmdAccept.TabIndex = 7;
			this.cmdAccept.Text = "Ok";
			this.cmdAccept.UseVisualStyleBackColor = true;
			this.cmdAccept.Click += new System.EventHandler(this.cmdAccept_Click);
			// 
			// cmdCancel
			// 
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(440, 44);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(100, 23);
			this.cmdCancel.TabIndex = 8;
			this.cmdCancel.Text = "Cancel";
			this.cmdCancel.UseVisualStyleBackColor = true;
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// lblGrpFormatPreview
			// 
			this.lblGrpFormatPreview.AutoSize = true;
			this.lblGrpFormatPreview.Location = new System.Drawing.Point(6, 65);
			this.lblGrpFormatPreview.Name = "lblGrpFormatPreview";
			this.lblGrpFormatPreview.Size = new System.Drawing.Size(115, 13);
			this.lblGrpFormatPreview.TabIndex = 12;
			this.lblGrpFormatPreview.Text = "preview: albert.einstein";
			this.toolTip.SetToolTip(this.lblGrpFormatPreview, "this is how the usernames will look like");
			// 
			// lblGrpVarId
			// 
			this.lblGrpVarId.AutoSize = true;
			this.lblGrpVarId.Location = new System.Drawing.Point(114, 78);
			this.lblGrpVarId.Name = "lblGrpVarId";
			this.lblGrpVarId.Size = new System.Drawing.Size(34, 13);
			this.lblGrpVarId.TabIndex = 14;
			this.lblGrpVarId.Text = "%ID%";
			this.toolTip.SetToolTip(this.lblGrpVarId, "group id (click to use)");
			this.lblGrpVarId.Click += new System.EventHandler(this.lblGrpVarId_Click);
			// 
			// lblGrpVarNme
			// 
			this.lblGrpVarNme.AutoSize = true;
			this.lblGrpVarNme.Location = new System.Drawing.Point(178, 78);
			this.lblGrpVarNme.Name = "lblGrpVarNme";
			this.lblGrpVarNme.Size = new System.Drawing.Size(54, 13);
			this.lblGrpVarNme.TabIndex = 15;
			this.lblGrpVarNme.Text = "%NAME%";
			this.toolTip.SetToolTip(this.lblGrpVarNme, "group name (click to use)");
			this.lblGrpVarNme.Click += new System.EventHandler(this.lblGrpVarNme_Click);
			// 
			// lblGrpVarOwner
			// 
			this.lblGrpVarOwner.AutoSize = true;
			this.lblGrpVarOwner.Location = new System.Drawing.Point(264, 78);
			this.lblGrpVarOwner.Name = "lblGrpVarOwner";
			this.lblGrpVarOwner.Size = new System.Drawing.Size(65, 13);
			this.lblGrpVarOwner.TabIndex = 16;
			this.lblGrpVarOwner.Text = "%OWNER%";
			this.toolTip.SetToolTip(this.lblGrpVarOwner, "group owner (click to use)");
			this.lblGrpVarOwner.Click += new System.EventHandler(this.lblGrpVarOwner_Click);
			// 
			// lblGrpVarMember
			// 
			this.lblGrpVarMember.AutoSize = true;
			this.lblGrpVarMember.Location = new System.Drawing.Point(114, 94);
			this.lblGrpVarMember.Name = "lblGrpVarMember";
			this.lblGrpVarMember.Size = new System.Drawing.Size(70, 13);
			this.lblGrpVarMember.TabIndex = 17;
			this.lblGrpVarMember.Text = "%MEMBER%";
			this.toolTip.SetToolTip(this.lblGrpVarMember, "members of the group (click to use)");
			this.lblGrpVarMember.Click += new System.EventHandler(this.lblGrpVarMember_Click);
			// 
			// lblGrpVarMemberCnt
			// 
			this.lblGrpVarMemberCnt.AutoSize = true;
			this.lblGrpVarMemberCnt.Location = new System.Drawing.Point(264, 96);
			this.lblGrpVarMemberCnt.Name = "lblGrpVarMemberCnt";
			this.lblGrpVarMemberCnt.Size = new System.Drawing.Size(92, 13);
			this.lblGrpVarMemberCnt.TabIndex = 18;
			this.lblGrpVarMemberCnt.Text = "%MEMBERCNT%";
			this.toolTip.SetToolTip(this.lblGrpVarMemberCnt, "count of group members (click to use)");
			this.lblGrpVarMemberCnt.Click += new System.EventHandler(this.lblGrpVarMemberCnt_Click);
			// 
			// cbShowGrp
			// 
			this.cbShowGrp.AutoSize = true;
			this.cbShowGrp.Checked = true;
			this.cbShowGrp.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cbShowGrp.Location = new System.Drawing.Point(6, 19);
			this.cbShowGrp.Name = "cbShowGrp";
			this.cbShowGrp.Size = new System.Drawing.Size(93, 17);
			this.cbShowGrp.TabIndex = 10;
			this.cbShowGrp.Text = "Export Groups";
			this.cbShowGrp.UseVisualStyleBackColor = true;
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.lblGrpVarMemberCnt);
			this.groupBox1.Controls.Add(this.lblGrpVarMember);
			this.groupBox1.Controls.Add(this.lblGrpVarOwner);
			this.groupBox1.Controls.Add(this.lblGrpVarNme);
			this.groupBox1.Controls.Add(this.lblGrpVarId);
			this.groupBox1.Controls.Add(this.lblGrpExportVars);
			this.groupBox1.Controls.Add(this.lblGrpFormatPreview);
			this.groupBox1.Controls.Add(this.txtGrpVarFormat);
			this.groupBox1.Controls.Add(this.cbShowGrp);
			this.groupBox1.Location = new System.Drawing.Point(126, 219);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(414, 125);
			this.groupBox1.TabIndex = 11;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "group format";
			// 
			// lblGrpExportVars
			// 
			this.lblGrpExportVars.AutoSize = true;
			this.lblGrpExportVars.Location = new System.Drawing.Point(6, 78);
			this.lblGrpExportVars.Name = "lblGrpExportVars";
			this.lblGrpExportVars.Size = new System.Drawing.Size(102, 13);
			this.lblGrpExportVars.TabIndex = 13;
			this.lblGrpExportVars.Text = "supported variables:";
			// 
			// txtGrpVarFormat
			// 
			this.txtGrpVarFormat.Location = new System.Drawing.Point(6, 42);
			this.txtGrpVarFormat.Name = "txtGrpVarFormat";
			this.txtGrpVarFormat.Size = new System.Drawing.Size(402, 20);
			this.txtGrpVarFormat.TabIndex = 11;
			this.txtGrpVarFormat.Text = "%NAME%";
			this.txtGrpVarFormat.TextChanged += new System.EventHandler(this.txtGrpVarFormat_TextChanged);
			// 
			// frmExport
			// 
			this.AcceptButton = this.cmdAccept;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(549, 444);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdAccept);
			this.Controls.Add(this.gbExportAs);
			this.Controls.Add(this.gbCsv);
			this.Controls.Add(this.gbFormat);
			this.Controls.Add(this.gbExport);
			this.Controls.Add(this.gbFileName);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "frmExport";
			this.ShowInTaskbar = false;
			this.Text = "Export";
			this.Load += new System.EventHandler(this.frmExport_Load);
			this.gbFileName.ResumeLayout(false);
			this.gbFileName.PerformLayout();
			this.gbExport.ResumeLayout(false);
			this.gbExport.PerformLayout();
			this.gbFormat.ResumeLayout(false);
			this.gbFormat.PerformLayout();
			this.gbCsv.ResumeLayout(false);
			this.gbCsv.PerformLayout();
			this.gbExportAs.ResumeLayout(false);
			this.gbExportAs.PerformLayout();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// ShowDialog's result is not checked; the box takes the dialog's FileName whenever that is
		/// non-empty.
		/// </summary>
		private void cmdChangeFileName_Click(object sender, System.EventArgs e)
		{
			SaveFileDialog dlgSave = new SaveFileDialog();
			dlgSave.FileName = txtFileName.Text;
			dlgSave.ShowDialog();

			if (dlgSave.FileName.Length > 0)
			{
				txtFileName.Text = dlgSave.FileName;
			}
		}

		/// <summary>
		/// Renders the sample person through the format being typed, so the label shows one user as
		/// the export would write it.
		/// </summary>
		private void txtExportFormat_TextChanged(object sender, System.EventArgs e)
		{
			lblUsrFormatPreview.Text = "preview: " + samplePerson.ToString(txtUsrVarFormat.Text);
		}

		private void lblVarName_Click(object sender, System.EventArgs e)
		{
			insertVarUsr("%NAME%");
		}

		private void lblVarId_Click(object sender, System.EventArgs e)
		{
			insertVarUsr("%ID%");
		}

		private void lblVarNName_Click(object sender, System.EventArgs e)
		{
			insertVarUsr("%NNAME%");
		}

		private void lblVarSName_Click(object sender, System.EventArgs e)
		{
			insertVarUsr("%SNAME%");
		}

		private void lblVarEMail_Click(object sender, System.EventArgs e)
		{
			insertVarUsr("%EMAIL%");
		}

		private void lblVarMailName_Click(object sender, System.EventArgs e)
		{
			insertVarUsr("%MAILNAME%");
		}

		private void lblVarMailDomain_Click(object sender, System.EventArgs e)
		{
			insertVarUsr("%MAILDOMAIN%");
		}

		private void lblVarGroup_Click(object sender, System.EventArgs e)
		{
			insertVarUsr("%GROUP%");
		}

		/// <summary>
		/// Inserts varname at the caret or over the selected text, then selects the inserted text
		/// so that another click replaces it. For example, with "%NNAME%,%SNAME% " and "%SNAME%"
		/// selected (start 8, length 7), clicking %ID% gives "%NNAME%,%ID% " with start 8 and
		/// length 4 selected.
		/// </summary>
		private void insertVarUsr(string varname)
		{
			string txt = txtUsrVarFormat.Text;
			int start = txtUsrVarFormat.SelectionStart;
			int len = txtUsrVarFormat.SelectionLength;
			
			// After this branch len holds varname.Length, so the len == 0 test below is false and
			// the text is not inserted twice.
			if (len > 0)
			{
				txt = txt.Remove(start, len);
				txt = txt.Insert(start, varname);
				len = varname.Length;
			}
			if (len == 0)
			{
				txt = txt.Insert(start, varname);
				len = varname.Length;
			}
			// Assigning Text raises TextChanged, which refreshes the user preview.
			txtUsrVarFormat.Text = txt;
			txtUsrVarFormat.SelectionStart = start;
			txtUsrVarFormat.SelectionLength = len;
			txtUsrVarFormat.Focus();
		}

		private void frmExport_Load(object sender, System.EventArgs e)
		{
			// Starts at the compact height without the csv box; rbCsv_CheckedChanged grows it when
			// csv is chosen.
			Size = new System.Drawing.Size(555, 391);
			// On first use the file defaults to export.txt in the user's Personal folder.
			if (Export.fileName == null)
			{
				Export.fileName = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\export.txt";
			}
			// expType 1 selects tree, 2 selects csv as segments-user-permission and 3 selects csv
			// as group-user. Any other value leaves csv selected with the csv sub-choice
			// unchanged.
			if (Export.expType == 1)
			{
				rbTree.Checked = true;
			}
			else
			{
				rbTree.Checked = false;
				if (Export.expType == 2)
				{
					rbSgtUsrPerm.Checked = true;
				}
				if (Export.expType == 3)
				{
					rbGrpUsr.Checked = true;
				}
			}
			// Clearing rbTree from code does not check rbCsv, so it is set explicitly; this raises
			// rbCsv_CheckedChanged, which shows or hides the csv box and resizes the window.
			rbCsv.Checked = !rbTree.Checked;
			txtUsrVarFormat.Text = Person.format;
			txtGrpVarFormat.Text = Group.format;
			// The stored file name is assigned after the radio buttons, so the extension swap they
			// trigger does not alter it.
			txtFileName.Text = Export.fileName;
			cbExportAdmin.Checked = Export.exportAdmin;
			cbExportWrite.Checked = Export.exportWrite;
			cbExportAssign.Checked = Export.exportAssign;
			cbExportRead.Checked = Export.exportRead;
			cbExportView.Checked = Export.exportView;
			txtMaxViewer.Text = Export.maxSugView.ToString();
			cbInheritAdmin.Checked = Export.inheritAdmin;
			cbInheritWrite.Checked = Export.inheritWrite;
			cbInheritAssign.Checked = Export.inheritAssign;
			cbInheritRead.Checked = Export.inheritRead;
			cbInheritView.Checked = Export.inheritView;
			cbShowGrp.Checked = Export.showGrp;
			cbShowUsr.Checked = Export.showUsr;
			txtSeperator.Text = Export.expCsvSep;
			txtStringQuot.Text = Export.expCsvQuot;
			// Fixed sample data used only for the two previews.
			if (samplePerson == null)
			{
				samplePerson = new Person(true);
			}
			samplePerson.email = "albert.einstein@genius.tld";
			samplePerson.userName = "a-einstein";
			samplePerson.preNme = "Albert";
			samplePerson.name = "Einstein";
			samplePerson.id = 1879;


			if (exampleGroup == null)
			{
				exampleGroup = new Group(true);
			}
			// Links the sample person to the sample group as owner and member, so owner and member
			// variables have something to show.
			exampleGroup.owner = samplePerson;
			samplePerson.AddToGroup(exampleGroup);
			exampleGroup.id = 1452;
			exampleGroup.grpNme = "Wissenschaftler";
		}

		private void cmdAccept_Click(object sender, System.EventArgs e)
		{
			// The dialog stays open when the file exists and the answer is No or Cancel, or when
			// the max viewer is no number or the existence check throws.
			bool ok = false;
			long maxViewer = 0;
			try
			{
				// Parsing comes first, so a max value that is not a number or is out of range for
				// Int64 throws before any overwrite prompt appears.
				maxViewer = Int64.Parse(txtMaxViewer.Text);
				//====== test if file exists ==========
				if (System.IO.File.Exists(txtFileName.Text))
				{
					DialogResult answer = MessageBox.Show(this, "this file does already exist. would you like to overwrite the file " + txtFileName.Text + " ?", "", MessageBoxButtons.YesNoCancel);
					ok = (answer == DialogResult.Yes);
				}
				else
				{
					ok = true;
				}
				//======= end test ====================
			}
			catch
			{
			}
			
			// Nothing is written back unless ok is true, so cancelling leaves every stored setting
			// as it was.
			if (ok)
			{
				//==== set export output type ========
				if (rbTree.Checked == true)
				{
					Export.expType = 1;
				}
				else
				{
					if (rbSgtUsrPerm.Checked == true)
					{
						Export.expType = 2;
					}
					else
					{
						Export.expType = 3;
					}
				}
				//==== setting export object name format
				Person.format = txtUsrVarFormat.Text;
				Group.format = txtGrpVarFormat.Text;
				//==== setting export infos
				InAdmin.Export.fileName = txtFileName.Text;
				InAdmin.Export.exportAdmin = cbExportAdmin.Checked;
				InAdmin.Export.exportWrite = cbExportWrite.Checked;
				InAdmin.Export.exportAssign = cbExportAssign.Checked;
				InAdmin.Export.exportRead = cbExportRead.Checked;
				InAdmin.Export.exportView = cbExportView.Checked;
				// Receives the value parsed above, which is only reached when parsing succeeded.
				InAdmin.Export.maxSugView = maxViewer;
				InAdmin.Export.inheritAdmin = cbInheritAdmin.Checked;
				InAdmin.Export.inheritWrite = cbInheritWrite.Checked;
				InAdmin.Export.inheritAssign = cbInheritAssign.Checked;
				InAdmin.Export.inheritRead = cbInheritRead.Checked;
				InAdmin.Export.inheritView = cbInheritView.Checked;
				InAdmin.Export.showGrp = cbShowGrp.Checked;
				InAdmin.Export.showUsr = cbShowUsr.Checked;
				InAdmin.Export.expCsvSep = txtSeperator.Text;
				InAdmin.Export.expCsvQuot = txtStringQuot.Text;

				// Setting DialogResult before Close lets the caller of ShowDialog see OK.
				this.DialogResult = DialogResult.OK;
				Close();
			}
		}

		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			// The designer already assigns Cancel to this button; setting it here as well makes
			// the result the same when this handler closes the form.
			this.DialogResult = DialogResult.Cancel;
			Close();
		}

		/// <summary>
		/// Does for the group format box what insertVarUsr does for the user box, using the same
		/// selection rules; setting Text refreshes the group preview.
		/// </summary>
		private void insertVarGrp(string varname)
		{
			string txt = txtGrpVarFormat.Text;
			int start = txtGrpVarFormat.SelectionStart;
			int len = txtGrpVarFormat.SelectionLength;
			
			if (len > 0)
			{
				txt = txt.Remove(start, len);
				txt = txt.Insert(start, varname);
				len = varname.Length;
			}
			if (len == 0)
			{
				txt = txt.Insert(start, varname);
				len = varname.Length;
			}
			txtGrpVarFormat.Text = txt;
			txtGrpVarFormat.SelectionStart = start;
			txtGrpVarFormat.SelectionLength = len;
			txtGrpVarFormat.Focus();
		}
		
		private void lblGrpVarId_Click(object sender, System.EventArgs e)
		{
			insertVarGrp("%ID%");
		}

		private void lblGrpVarNme_Click(object sender, System.EventArgs e)
		{
			insertVarGrp("%NAME%");
		}

		private void lblGrpVarOwner_Click(object sender, System.EventArgs e)
		{
			insertVarGrp("%OWNER%");
		}

		private void lblGrpVarMember_Click(object sender, System.EventArgs e)
		{
			insertVarGrp("%MEMBER%");
		}

		private void lblGrpVarMemberCnt_Click(object sender, System.EventArgs e)
		{
			insertVarGrp("%MEMBERCNT%");
		}

		/// <summary>
		/// Renders the sample group through the typed format.
		/// </summary>
		private void txtGrpVarFormat_TextChanged(object sender, System.EventArgs e)
		{
			lblGrpFormatPreview.Text = "preview: " + exampleGroup.ToString(txtGrpVarFormat.Text);		
		}

		/// <summary>
		/// Runs on both check and uncheck, and acts only when tree becomes checked. For example,
		/// "C:\out\export.csv" becomes "C:\out\export.txt". EndsWith is case-sensitive, so ".CSV"
		/// is left as it is.
		/// </summary>
		private void rbTree_CheckedChanged(object sender, System.EventArgs e)
		{
			string file = txtFileName.Text;
			if (rbTree.Checked == true)
			{
				if (file.EndsWith(".csv"))
				{
					file = file.Substring(0, file.Length - 4) + ".txt";
				}
			}
			txtFileName.Text = file;		
		}

		/// <summary>
		/// The height grows from 391 to 480 so the csv box, placed at y 350 with height 84, fits
		/// inside the window.
		/// </summary>
		private void rbCsv_CheckedChanged(object sender, System.EventArgs e)
		{
			gbCsv.Visible = rbCsv.Checked;
			if (gbCsv.Visible)
			{
				Size = new System.Drawing.Size(555, 480);
			}
			else
			{
				Size = new System.Drawing.Size(555, 391);
			}
			string file = txtFileName.Text;
			// Mirrors rbTree_CheckedChanged: only a name ending in ".txt" is changed, its last
			// four characters replaced by ".csv".
			if (rbCsv.Checked == true)
			{
				if (file.EndsWith(".txt"))
				{
					file = file.Substring(0, file.Length - 4) + ".csv";
				}
			}
			txtFileName.Text = file;
		}
	}
}
