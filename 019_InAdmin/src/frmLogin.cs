using System;
using System.Windows.Forms;

namespace InAdmin
{
    public partial class frmLogin : Form
    {
        public frmLogin()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Logs in with process 9 (SvrComm.GetUsrInfo). A reply without a result table is a refused
        /// login; otherwise Program.loginUsr is filled and frmSgtAdmin opens, which ends the program
        /// when it is closed.
        /// </summary>
        private void btnLogin_Click(object sender, EventArgs e)
        {
            string xmlStr;
            if (SvrComm.GetUsrInfo(txtUsrNme.Text, txtPw.Text, out xmlStr))
            {
                MyXml x = new MyXml();
                x.SetSource(xmlStr);
                if (x.SetTable("result") != null)
                {
                    Program.loginUsr = new LoginUser();
                    Program.loginUsr.usrNme = txtUsrNme.Text;
                    Program.loginUsr.usrPw = txtPw.Text;
                    Program.loginUsr.usrId = Convert.ToInt32(x.GetValue("usrid"));
                    long adm;
                    Program.loginUsr.superAdm = long.TryParse(x.GetValue("issuperadm"), out adm) && adm != 0;
                    this.Hide();
                    new frmSgtAdmin().Show();
                    return;
                }
            }
            MsgBox.Show("Login failed", xmlStr);
        }
    }
}
