namespace InAdmin {
    partial class frmLogin {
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
            this.lblUsrNme = new System.Windows.Forms.Label();
            this.txtUsrNme = new System.Windows.Forms.TextBox();
            this.lblPw = new System.Windows.Forms.Label();
            this.txtPw = new System.Windows.Forms.TextBox();
            this.btnLogin = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblUsrNme
            // 
            this.lblUsrNme.AutoSize = true;
            this.lblUsrNme.Location = new System.Drawing.Point(12, 15);
            this.lblUsrNme.Name = "lblUsrNme";
            this.lblUsrNme.Size = new System.Drawing.Size(61, 13);
            this.lblUsrNme.TabIndex = 0;
            this.lblUsrNme.Text = "User name:";
            // 
            // txtUsrNme
            // 
            this.txtUsrNme.Location = new System.Drawing.Point(90, 12);
            this.txtUsrNme.Name = "txtUsrNme";
            this.txtUsrNme.Size = new System.Drawing.Size(160, 20);
            this.txtUsrNme.TabIndex = 1;
            // 
            // lblPw
            // 
            this.lblPw.AutoSize = true;
            this.lblPw.Location = new System.Drawing.Point(12, 41);
            this.lblPw.Name = "lblPw";
            this.lblPw.Size = new System.Drawing.Size(56, 13);
            this.lblPw.TabIndex = 2;
            this.lblPw.Text = "Password:";
            // 
            // txtPw
            // 
            this.txtPw.Location = new System.Drawing.Point(90, 38);
            this.txtPw.Name = "txtPw";
            this.txtPw.PasswordChar = '*';
            this.txtPw.Size = new System.Drawing.Size(160, 20);
            this.txtPw.TabIndex = 3;
            // 
            // btnLogin
            // 
            this.btnLogin.Location = new System.Drawing.Point(175, 66);
            this.btnLogin.Name = "btnLogin";
            this.btnLogin.Size = new System.Drawing.Size(75, 23);
            this.btnLogin.TabIndex = 4;
            this.btnLogin.Text = "Login";
            this.btnLogin.Click += new System.EventHandler(this.btnLogin_Click);
            // 
            // frmLogin
            // 
            this.AcceptButton = this.btnLogin;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(264, 101);
            this.Controls.Add(this.btnLogin);
            this.Controls.Add(this.txtPw);
            this.Controls.Add(this.lblPw);
            this.Controls.Add(this.txtUsrNme);
            this.Controls.Add(this.lblUsrNme);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "frmLogin";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Invention Network Administration";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblUsrNme;
        private System.Windows.Forms.TextBox txtUsrNme;
        private System.Windows.Forms.Label lblPw;
        private System.Windows.Forms.TextBox txtPw;
        private System.Windows.Forms.Button btnLogin;
    }
}
