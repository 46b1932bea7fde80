using System;
using System.Windows.Forms;

namespace WordExport
{
    /// <summary>
    /// Lets the user pick a Word template (.dotx/.docx) for the export and choose whether the
    /// table of contents, the page header and the page footer are added to it.
    /// </summary>
    public partial class FormTemplate : System.Windows.Forms.Form
    {
        /// <summary>
        ///  Constructor
        /// </summary>
        public FormTemplate()
        {
            InitializeComponent();
        }

        public bool IncludeDirectory
        {
            get { return chkDirectory.Checked; }
            set { chkDirectory.Checked = value; }
        }

        public bool SetPageHeader
        {
            get { return chkHeader.Checked; }
            set { chkHeader.Checked = value; }
        }

        public bool SetPageFooter
        {
            get { return chkFooter.Checked; }
            set { chkFooter.Checked = value; }
        }

        public string SelectedTemplateFile
        {
            get { return txtTemplateFile.Text; }
            set { txtTemplateFile.Text = value; }
        }

        #region "Events"

        /// <summary>
        /// Choose the template file
        /// </summary>
        private void btnBrowse_Click(object sender, EventArgs e)
        {
            OpenFileDialog openDlg = new OpenFileDialog();
            openDlg.Title = "Word Template";
            openDlg.Filter = "Word Template|*.dotx;*.docx";
            if (openDlg.ShowDialog() == DialogResult.OK)
            {
                txtTemplateFile.Text = openDlg.FileName;
            }
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        #endregion
    }
}
