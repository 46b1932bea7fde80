namespace WordExport
{
    partial class FormTemplate : System.Windows.Forms.Form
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
            this.lblTemplateFile = new LngSelect.LocalisedControls.Label();
            this.txtTemplateFile = new System.Windows.Forms.TextBox();
            this.btnBrowse = new LngSelect.LocalisedControls.SipSimpleButton();
            this.chkDirectory = new LngSelect.LocalisedControls.CheckBox();
            this.chkHeader = new LngSelect.LocalisedControls.CheckBox();
            this.chkFooter = new LngSelect.LocalisedControls.CheckBox();
            this.btnOk = new LngSelect.LocalisedControls.SipSimpleButton();
            this.btnCancel = new LngSelect.LocalisedControls.SipSimpleButton();
            this.SuspendLayout();
            // 
            // lblTemplateFile
            // 
            this.lblTemplateFile.AutoSize = true;
            this.lblTemplateFile.Location = new System.Drawing.Point(10, 12);
            this.lblTemplateFile.Name = "lblTemplateFile";
            this.lblTemplateFile.Text = "Formatvorlage";
            // 
            // txtTemplateFile
            // 
            this.txtTemplateFile.Location = new System.Drawing.Point(10, 32);
            this.txtTemplateFile.Name = "txtTemplateFile";
            this.txtTemplateFile.Size = new System.Drawing.Size(330, 22);
            this.txtTemplateFile.TabIndex = 0;
            // 
            // btnBrowse
            // 
            this.btnBrowse.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnBrowse.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnBrowse.Location = new System.Drawing.Point(346, 32);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(30, 22);
            this.btnBrowse.TabIndex = 1;
            this.btnBrowse.Text = "...";
            this.btnBrowse.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // chkDirectory
            // 
            this.chkDirectory.AutoSize = true;
            this.chkDirectory.LngId = 7084;
            this.chkDirectory.Location = new System.Drawing.Point(10, 66);
            this.chkDirectory.Name = "chkDirectory";
            this.chkDirectory.TabIndex = 2;
            this.chkDirectory.Text = "Inhaltsverzeichnis";
            // 
            // chkHeader
            // 
            this.chkHeader.AutoSize = true;
            this.chkHeader.Location = new System.Drawing.Point(10, 90);
            this.chkHeader.Name = "chkHeader";
            this.chkHeader.TabIndex = 3;
            this.chkHeader.Text = "Kopfzeile";
            // 
            // chkFooter
            // 
            this.chkFooter.AutoSize = true;
            this.chkFooter.Location = new System.Drawing.Point(10, 114);
            this.chkFooter.Name = "chkFooter";
            this.chkFooter.TabIndex = 4;
            this.chkFooter.Text = "Fußzeile";
            // 
            // btnOk
            // 
            this.btnOk.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnOk.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnOk.LngId = 122;
            this.btnOk.Location = new System.Drawing.Point(190, 146);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(90, 23);
            this.btnOk.TabIndex = 5;
            this.btnOk.Text = "OK";
            this.btnOk.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Flat;
            this.btnCancel.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue;
            this.btnCancel.LngId = 24;
            this.btnCancel.Location = new System.Drawing.Point(286, 146);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(90, 23);
            this.btnCancel.TabIndex = 6;
            this.btnCancel.Text = "Abbrechen";
            this.btnCancel.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // FormTemplate
            // 
            this.ClientSize = new System.Drawing.Size(386, 180);
            this.Controls.Add(this.lblTemplateFile);
            this.Controls.Add(this.txtTemplateFile);
            this.Controls.Add(this.btnBrowse);
            this.Controls.Add(this.chkDirectory);
            this.Controls.Add(this.chkHeader);
            this.Controls.Add(this.chkFooter);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnCancel);
            this.Font = new System.Drawing.Font("Verdana", 9F);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormTemplate";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Formatvorlage";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal LngSelect.LocalisedControls.Label lblTemplateFile;
        internal System.Windows.Forms.TextBox txtTemplateFile;
        internal LngSelect.LocalisedControls.SipSimpleButton btnBrowse;
        internal LngSelect.LocalisedControls.CheckBox chkDirectory;
        internal LngSelect.LocalisedControls.CheckBox chkHeader;
        internal LngSelect.LocalisedControls.CheckBox chkFooter;
        internal LngSelect.LocalisedControls.SipSimpleButton btnOk;
        internal LngSelect.LocalisedControls.SipSimpleButton btnCancel;
        private System.ComponentModel.IContainer components = null;
    }
}
