/*
 * Drives a dialog that collects Word export choices, keeps them per user on the server and runs
 * the export on a background thread while a timer shows progress. On load it fills the
 * comment-status drop-down from a server response, appends three localized entries, restores the
 * saved option string and lists the user's additional fields. OK saves the options, asks for a
 * .docx path, copies the control states into the static Options.Word settings, builds a
 * DataDownload for the chosen ids and starts ThreadWordToExport. The worker and the timer share
 * m_dsread and m_finished; the timer closes the form once the worker sets m_finished.
 * SetDocIdsAndUsrId must run before the form loads, because the load handler reads m_usr.Id.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using System.Linq;
using System.Diagnostics;

using Microsoft.VisualBasic;

using BELTETO.TextHighlighting;

using IxsaLix.Types;
using static IxsaLix.Data.XML;
using IxsaLix.Diagnostics;

using LngSelect;
using IxsaLix.Controls;
using ServerRequestManager;
using SipImageDownload;
using SipServerComm;


namespace WordExport
{
    public partial class FormExportSetting : System.Windows.Forms.Form
    {
        /// <summary>
        /// Static slot for a dialog instance; the code here only clears it, in ResetDialog, on
        /// cancel, on closing and after the export finishes.
        /// </summary>
        public static FormExportSetting g_WordExportDlg = null;
        
        /// <summary>
        /// Set true as soon as OK is pressed, before the save dialog, and not reset here, so it
        /// stays true even if the user cancels the file choice.
        /// </summary>
        public bool m_wordExportStarted = false;
        /// <summary>
        /// Supplies the Id used for the comment-status request, the stored options, the additional
        /// field list and the family dialog; null until SetDocIdsAndUsrId runs.
        /// </summary>
        protected User m_usr = null;
        
        /// <summary>
        /// Passed only to the family dialog, together with the document ids.
        /// </summary>
        protected long[] m_memIds = null;
        /// <summary>
        /// Ids to export, in export order; btnFamilyView can replace this array with a reordered
        /// one before OK is pressed.
        /// </summary>
        protected int[] m_docIds = null;
        
        /// <summary>
        /// Tracks which way btnChkAll acts next: true means the next click clears everything.
        /// </summary>
        protected bool m_allChecked = false;
        
        /// <summary>
        /// Created on OK and read by both the worker thread and the timer; while it is null the
        /// timer treats progress as 0.
        /// </summary>
        private DataDownload m_dsread = null;
        
        /// <summary>
        /// Set in the worker's finally block and polled by the timer, which closes the form once it
        /// becomes true.
        /// </summary>
        protected bool m_finished = false;
        /// <summary>
        /// Null until OK starts the export; cancel and closing abort it when set.
        /// </summary>
        protected Thread m_exportThread = null;
        
        /// <summary>
        /// One instance reused for every click of btnTemplate, so it is shown again with whatever
        /// state it had before being seeded.
        /// </summary>
        private FormTemplate m_Template = new FormTemplate();
        
        /// <summary>
        /// Lookup used by GetSelAddFlds, which indexes it by each grid row's key.
        /// </summary>
        protected AdditionalFieldList m_fieldList = null;

        /// <summary>
        /// Target path chosen on OK; stays null if the user leaves the save dialog without a name.
        /// </summary>
        protected string m_fileName = null;

        
        /// <summary>
        ///  Constructor
        /// </summary>
        public FormExportSetting()
        {
            // Starts true so that the first click of btnChkAll clears every option.
            m_allChecked = true;
            InitializeComponent();
            // Must follow InitializeComponent, which creates colAddFldName; the designer leaves
            // that column's header empty, so it is filled here.
            Translate();
        }
        
        
        /// <summary>
        /// Reset Dialog
        /// </summary>
        public static void ResetDialog()
        {
            // Only clears the static slot; it does not close or dispose the form itself.
            g_WordExportDlg = null;
        }
        
        
        /// <summary>
        /// Sets doc ids to be exported and the user
        /// </summary>
        /// <param name="docIds"></param>
        /// <param name="inUsr"></param>
        public void SetDocIdsAndUsrId(int[] docIds, long[] memIds, User inUsr)
        {
            // Stores the references as given; m_memIds is only ever handed on to the family
            // dialog.
            m_usr = inUsr;
            m_memIds = memIds;
            m_docIds = docIds;
        }
        
        
        /// <summary>
        /// Translate Dialog
        /// </summary>
        protected void Translate()
        {
            colAddFldName.HeaderText = LngSelect.LocalisationDb.GetLng(2611);
        }
        
        #region "Events"
        
        private void FormExportSetting_Load(object sender, System.EventArgs e)
        {
            // The drop-down caption is set at runtime because the designer leaves it empty.
            ddbFlags.ButtonText = LngSelect.LocalisationDb.GetLng(7112);

            // Asks the server for the comment-status list under request key 1; the response
            // collection is then looked up with the same key "1".
            ServerRequestManager.Itf srv = new ServerRequestManager.Itf();
            Microsoft.VisualBasic.Collection col = null;
            srv.Init(m_usr.Id);
            ddbFlags.ShowCheck = true;
            ddbFlags.ShowImage = true;
            string sFilter = ServerDocComment.GetCmtStatListXML(m_usr.Id);
            srv.AddRequest(SipConstants.enServerOrder.REQ_CMTSTAT_LIST, sFilter, 1);


            // Only a successful response containing that key fills the drop-down; otherwise it
            // stays empty, which also lowers the option string length LoadOptFrmSvr requires.
            if (srv.GetResponse(ref col) && col.Contains("1"))
            {
                ServerRequestManager.ServerResponse resp = (ServerRequestManager.ServerResponse)col["1"];
                SipServerComm.DocCmtStatusList statList = SipServerComm.ServerDocComment.CreateCmtStatusListFromXML(new IxsaLix.Data.XML.Manager(resp.xml));
                foreach (SipServerComm.DocCmtStatus status in statList.Values)
                {
                    // Statuses without text are skipped, so the item count can be lower than the
                    // number of statuses returned.
                    if (status.Text != "")
                    {
                        ddbFlags.Items.Add(status.Text, status.Icon);
                    }
                }
                // Three fixed localized entries follow the statuses; SetWordExportOptions
                // recognises them by their text and maps them to LastDocCmt, LastPatCmt and
                // HighDocCmt instead of CmtState.
                ddbFlags.Items.Add(LngSelect.LocalisationDb.GetLng(5029));
                ddbFlags.Items.Add(LngSelect.LocalisationDb.GetLng(5030));
                ddbFlags.Items.Add(LngSelect.LocalisationDb.GetLng(5031));
                // Every item starts checked; the saved option string may then overwrite these
                // states item by item.
                foreach (ToolStripMenuItem mi in ddbFlags.Items)
                {
                    mi.Checked = true;
                }
            }

            // load Opt of Export and check CheckBox
            LoadOptFrmSvr();

            // Runs after the options are restored so ddbFlags matches chkDocCmt even when
            // restoring it did not change its state and so raised no CheckedChanged.
            IsCheckedDoc();
            Text = LngSelect.LocalisationDb.GetLng(7088);

            // Each row is added with field.Id and unchecked cells; GetSelAddFlds later looks
            // fields up by row.Key, so the key and the list's index must agree.
            m_fieldList = SipServerComm.InAdditionalField.GetFieldList(m_usr.Id);
            if (m_fieldList.Count > 0)
            {
                foreach (AdditionalField field in m_fieldList.Values)
                {
                    lstAddFlds.Rows.Add(field.Id, new object[] { false, field.Name });
                }
            }
        }
        
        /// <summary>
        /// Enable/disable comment list
        /// </summary>
        private void IsCheckedDoc()
        {

            // ddbFlags is usable only while document comments are to be exported.
            if (chkDocCmt.Checked)
            {
                ddbFlags.Enabled = true;
            }
            else
            {
                ddbFlags.Enabled = false;
            }
        }
            
        /// <summary>
        /// Help
        /// </summary>
        private void btnHelp_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Failures opening help are reported and shown in a message box, not rethrown.
                HelpLink.OpenHelp("G_Lnk_Help_ExcelExport_");
            }
            catch (System.Exception ex)
            {
                ErrorReporting.ReportError(ex);
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
        }
        
        /// <summary>
        /// Check All
        /// </summary>
        private void btnChkAll_Click(object sender, EventArgs e)
        {
            // Toggles between clearing and setting every option, switching the button's localized
            // caption id to match the next action.
            if (m_allChecked)
            {
                ChkAll(false);
                m_allChecked = false;
                btnChkAll.LngId = 255;
                Invalidate();
            }
            else
            {
                ChkAll(true);
                m_allChecked = true;
                btnChkAll.LngId = 2607;
            }
        }
        
        
        /// <summary>
        /// Cancel current export
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            // The static slot is cleared and a running worker aborted before closing; Close then
            // raises FormClosing, which runs the same abort again.
            g_WordExportDlg = null;
            if (m_exportThread != null)
            {
                m_exportThread.Abort();
            }
            Close();
        }
        
        
        /// <summary>
        /// Event to update progressbar
        /// </summary>
        private void tmrProgressRefresh_Tick(object sender, System.EventArgs e)
        {
            // Runs every 300 ms once OK has started the export; converts the downloader's counters
            // into the bar's gray percentage.
            try
            {
                int percentage = 0;
                if (m_dsread == null)
                {
                    percentage = 0;
                }
                else
                {
                    int iMax = 0;
                    iMax = m_dsread.MaxValue;
                    // Guards against division by zero when the maximum is still 0. Example: Value
                    // 37, MaxValue 150 gives 3700 / 150 = 24 by integer division.
                    if (iMax == 0)
                    {
                        iMax = 1;
                    }
                    percentage = m_dsread.Value * 100 / iMax;
                    // When a table of contents is built (directory export with CreateDirectory set
                    // or no template), the bar is reset to 1 each tick and then raised below, so
                    // it shows at least 1 and follows percentage; otherwise it only ever rises.
                    if (Options.Word.ExportDirectory == true)
                    {
                        if (Options.Word.CreateDirectory == true || Options.Word.TemplatePath == "")
                        {
                            progBar.GrayPercent = 1;
                        }
                    }
                }
                if (percentage > progBar.GrayPercent)
                {
                    progBar.GrayPercent = percentage;
                }
            }
            catch (System.Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Console.WriteLine(ex.ToString());
            }
            // Checked outside the try so the form still closes when updating the bar throws.
            if (m_finished)
            {
                g_WordExportDlg = null;
                tmrProgressRefresh.Enabled = false;
                Close();
            }
        }
        
        /// <summary>
        /// Disable and enable simple buttons Help and Cancel
        /// </summary>
        private void EnableSimpleButtons(bool enabled)
        {
            // Only Cancel and Help are toggled; GetFilePath uses this to block both while the save
            // dialog is open.
            btnCancel.Enabled = enabled;
            btnHelp.Enabled = enabled;
        }
        
        /// <summary>
        /// Begin export
        /// </summary>
        private void btnOk_Click(object sender, System.EventArgs e)
        {
            // Locks the inputs and shows the progress bar first; the options are then saved to the
            // server before the file dialog, so they persist even if the user cancels the file
            // choice.
            DisableForm(false);

            m_wordExportStarted = true;

            //save Opt of Export on Server
            SveOptToSvr();

            // With no document ids the export is not started.
            if (m_docIds.Count() > 0)
            {
                m_fileName = GetFilePath(m_docIds);
                if (m_fileName == null)
                {
                    // A cancelled save dialog re-enables the form and returns without starting
                    // anything.
                    DisableForm(true);
                    return;
                }

                try
                {
                    // Options.Word is filled from the controls first, then the downloader is built
                    // for the current m_docIds, including any order set by the family dialog.
                    SetWordExportOptions();
                    m_dsread = new DataDownload(m_usr);
                    m_dsread.SetDocIdsAndOpt(m_docIds);
                }
                catch (System.Exception ex)
                {
                    ErrorReporting.ReportError(ex);
                    Interaction.MsgBox(ex, MsgBoxStyle.OkOnly);
                }
                
                
                Thread wordExportThread = null;
                // The worker is kept in m_exportThread so cancel and closing can abort it.
                wordExportThread = new Thread(new ThreadStart(ThreadWordToExport));
                m_exportThread = wordExportThread;
                wordExportThread.Start();
                
                try
                {
                    // The timer polls progress and m_finished every 300 ms.
                    tmrProgressRefresh.Interval = 300;
                    tmrProgressRefresh.Enabled = true;
                }
                catch (System.Exception ex)
                {
                    ErrorReporting.ReportError(ex);
                    Console.WriteLine(ex);
                }
            }
        }
        
        
        /// <summary>
        /// Thread to Export the data
        /// </summary>
        private void ThreadWordToExport()
        {
            try
            {
                // Runs on the worker thread and reads m_fileName, m_docIds and m_dsread set up by
                // btnOk_Click.
                CreateWordDocument.WDExport wdExp = new CreateWordDocument.WDExport();
                // DRAW THE DIRECTORY                               
                if (Options.Word.ExportDirectory == true)
                {
                    // Patent titles are fetched only under the same directory condition the timer
                    // uses to pin the bar at 1.
                    if (Options.Word.TemplatePath == "" || Options.Word.CreateDirectory == true)
                    {
                        m_dsread.GetPatentTitle(m_docIds);
                    }

                }
                // Writes the document to the chosen path using the prepared downloader.
                wdExp.CreateWordDocument(m_fileName,m_dsread);
            }
            catch (ThreadAbortException ex)
            {
                // An abort from cancel or closing ends up here and is only written to the console.
                Console.WriteLine(ex);
            }
            catch (System.Exception ex)
            {
                // Any other error is reported and shown from the worker thread.
                ErrorReporting.ReportError(ex);
                MessageBox.Show(ex.ToString());
            }
            finally
            {
                // Set on success, failure or abort alike, so the timer always gets its signal to
                // close the form.
                m_finished = true;
            }
        }
        
        
           /// <summary>
        /// Call FilledFormTemplate-Dialog
        /// </summary>
        private void btnTemplate_Click(object sender, EventArgs e)
        {

            // The template dialog is seeded from Options.Word, so it shows the restored or last
            // accepted values.
            m_Template.IncludeDirectory = Options.Word.CreateDirectory;
            m_Template.SetPageHeader = Options.Word.CreateHeader;
            m_Template.SetPageFooter = Options.Word.CreateFooter;
            m_Template.SelectedTemplateFile = Options.Word.TemplatePath;
            m_Template.ShowDialog();

            // OK copies all four settings back; any other result only clears TemplatePath and
            // keeps the header, footer and directory flags. These values are saved with the other
            // options on the next OK.
            if (m_Template.DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                Options.Word.CreateFooter = m_Template.SetPageFooter;
                Options.Word.CreateHeader = m_Template.SetPageHeader;
                Options.Word.CreateDirectory = m_Template.IncludeDirectory;
                Options.Word.TemplatePath = m_Template.SelectedTemplateFile;
            }
            else
            {
                //Set the Template on Default. If the user clicked NO
                Options.Word.TemplatePath = "";
            }
            
        }
        /// <summary>
        /// Reset template options
        /// </summary>
        private void SetTemplateNull()
        {
            // Clears all four template settings to their defaults.
            Options.Word.CreateFooter = false;
            Options.Word.CreateHeader = false;
            Options.Word.CreateDirectory = false;
            Options.Word.TemplatePath = "";
        }

        private void cbExportPatFam_CheckedChanged_1(object sender, System.EventArgs e)
        {
            // Same toggle as chkPatFam_CheckedChanged: the family limit is editable only while
            // family export is ticked.
            if (chkPatFam.Checked)
            {
                nudMaxPatfamCnt.Enabled = true;
            }
            else
            {
                nudMaxPatfamCnt.Enabled = false;
            }
        }

        private void chkPatFam_CheckedChanged(object sender, System.EventArgs e)
        {

            // The designer starts the limit box disabled, matching an unticked chkPatFam;
            // restoring options or ChkAll triggers this through CheckedChanged.
            if (chkPatFam.Checked)
            {
                nudMaxPatfamCnt.Enabled = true;
            }
            else
            {
                nudMaxPatfamCnt.Enabled = false;
            }
        }

        /// <summary>
        /// Invokes the familiy-dialog
        /// </summary>
        private void btnFamilyView_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // The family dialog gets the user, member ids and current document ids and returns
                // a new id list.
                FamilyView.Itf fam = new FamilyView.Itf(m_usr,m_memIds, m_docIds);
                int[] sortIndexNew;   
                List<int> sortedIndexList = new List<int>();
                sortIndexNew = fam.GetDocids();

                // A null or empty result leaves m_docIds unchanged; otherwise the returned ids are
                // reversed. Example: [5, 9, 2] becomes [2, 9, 5].
                if (sortIndexNew != null && sortIndexNew.Count() > 0)
                {
                    sortedIndexList =  sortIndexNew.ToList();
                    sortedIndexList.Reverse();
                    m_docIds = sortedIndexList.ToArray();
                }
            }
            catch (System.Exception ex)
            {
                ErrorReporting.ReportError(ex);
                MessageBox.Show(ex.Message, "");
            }
        }
        
        /// <summary>
        /// Also reached from Cancel and from the timer's Close, so a running worker is aborted on
        /// every path that closes the form.
        /// </summary>
        private void FormExportSetting_FormClosing(object sender, FormClosingEventArgs e)
        {
            // dispose form - remove static reference
            g_WordExportDlg = null;
            
            // abort thread - if thread is working in case user closes window - mostly via closing via window system menu
            if (m_exportThread != null)
            {
                m_exportThread.Abort();
            }
        }
        
        #endregion
        
        #region "Methods"
        
        /// <summary>
        /// Invokes the save-file-dialog-window
        /// </summary>
        /// <param name="docIds"></param>
        /// <returns></returns>
        string GetFilePath(int[] docIds)
        {
            // Returns the chosen path, null if the dialog ends without a name, and "" when docIds
            // is empty (after a message).
            string retStr = "";
            try
            {
                if (docIds.Count() == 0)
                {
                    System.Windows.Forms.MessageBox.Show("unable to export: no data available/selected");
                }
                else
                {
                    System.Windows.Forms.SaveFileDialog saveDlg = new System.Windows.Forms.SaveFileDialog();
                    saveDlg.Title = "Save as Word File";
                    saveDlg.Filter = "Word File|*.docx";
                    saveDlg.DefaultExt = "*.docx";
                    saveDlg.OverwritePrompt = true;
                
                    // disable cancel/help buttons before we show the dialog - to prevent escape/cancel while saving file!
                    EnableSimpleButtons(false);
                    saveDlg.ShowDialog();
                    EnableSimpleButtons(true);
                
                    // FileName is empty when the user cancels, which becomes the null result
                    // checked by btnOk_Click.
                    retStr = saveDlg.FileName;
                
                    if (string.IsNullOrEmpty(retStr))
                    {
                        return null;
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorReporting.ReportError(ex);
            
                // After an exception a path that had been picked is dropped (null); otherwise the
                // method falls through and returns "".
                if (!string.IsNullOrEmpty(retStr))
                {
                    return null;
                }
            
                Console.WriteLine(ex.Message);
            }
            return retStr;
        }
        
        /// <summary>
        /// Invokes the default browser
        /// </summary>
        /// <param name="inUrl"></param>
        private void NavigateURL(string inUrl)
        {
            try
            {
                // Hands the URL to the shell, which opens it with the default handler; failures
                // are reported and shown.
                Process.Start(inUrl);
            }
            catch (System.Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Interaction.MsgBox(ex.Message);
            }
        }
        
        /// <summary>
        /// Sets the export options
        /// </summary>
        private void SetWordExportOptions()
        {
            // Copies the control states into the static Options.Word settings read by the export;
            // application number, title, document number and priority are always exported, so
            // chkTitle has no effect here.
            Options.Word.ExportApplNo = true;
            Options.Word.ExportAbstract = chkAbst.Checked;
            Options.Word.ExportClaims = chkClaims.Checked;
            Options.Word.ExportDescription = chkDescription.Checked;
            Options.Word.ExportInventors = chkInv.Checked;
            Options.Word.ExportApplicants = chkApp.Checked;
            Options.Word.ExportLegalStatus = chkLegalStat.Checked;
            Options.Word.ExportIpc = chkIPC.Checked;
            Options.Word.ExportCpc = chkCpc.Checked;
            Options.Word.ExportFigures = chkFigures.Checked;
            Options.Word.ExportFamily = chkPatFam.Checked;
            Options.Word.ExportImage = chkImage.Checked;
            Options.Word.MaxPatFamCnt = (int)nudMaxPatfamCnt.Value;
            Options.Word.ExportDirectory = chkDirectory.Checked;
            Options.Word.PDFLink = chkPdfLink.Checked;

            // A limit of 0 means no limit. Example: the box at 0 stores int.MaxValue, while 10
            // stays 10.
            if (Options.Word.MaxPatFamCnt == 0) Options.Word.MaxPatFamCnt = int.MaxValue;

            Options.Word.EnableHighlighting = chkEnableHighlighting.Checked;
            if (Options.Word.EnableHighlighting)
            {
                // The highlighting schema is set only when highlighting is on; otherwise its
                // previous value is left as it was.
                Options.Word.TextHighlightingSchema = Schema.Default;
            }

            // The checkbox asks to leave links out, so its value is inverted.
            Options.Word.ExportLink = (!chkDocNoLink.Checked);
            Options.Word.ExportCorporateAbstract = chkCorpAbst.Checked;
            Options.Word.ExportDocumentComment = chkDocCmt.Checked;
            Options.Word.ExportTitle = true;
            Options.Word.ExportDocNo = true;
            Options.Word.ExportPriority = true;
            Options.Word.Name = txtExportTitleInfo.Text;

            Options.Word.exportFields = GetSelAddFlds().ToArray();

            List<string> sl = new List<string>();
            // The three comment flags are cleared first so unchecked items leave them false;
            // checked items with any other text are collected by text into CmtState.
            Options.Word.LastDocCmt = false;
            Options.Word.LastPatCmt = false;
            Options.Word.HighDocCmt = false;
            foreach (ToolStripMenuItem mi in ddbFlags.Items)
            {
                if (mi.Checked)
                {
                    if (mi.Text == LngSelect.LocalisationDb.GetLng(5029))
                    {
                        Options.Word.LastDocCmt = mi.Checked;
                    }
                    else if (mi.Text == LngSelect.LocalisationDb.GetLng(5030))
                    {
                        Options.Word.LastPatCmt = mi.Checked;
                    }
                    else if (mi.Text == LngSelect.LocalisationDb.GetLng(5031))
                    {
                        Options.Word.HighDocCmt = mi.Checked;
                    }
                    else
                    {
                        sl.Add(mi.Text);
                    }
                }
            }
            Options.Word.CmtState = sl;

        }
        
        
        /// <summary>
        /// Returns the selected additional fields in a list
        /// </summary>
        /// <returns></returns>
        protected List<AdditionalField> GetSelAddFlds()
        {
            // Collects checked rows in grid order, taking the field object from m_fieldList by the
            // row's key; the check cell must hold a bool, which both the load code and ChkAll
            // write.
            List<AdditionalField> retFlds = new List<AdditionalField>();
            
            foreach (SipViewRow row in lstAddFlds.Rows)
            {
                if ((bool)row.Cells[0].Value)
                {
                    retFlds.Add(m_fieldList[row.Key]);
                }
            }
            
            return retFlds;
        }
        
        #endregion
        
        /// <summary>
        /// Check all - or deselect all - checkboxes
        /// </summary>
        /// <param name="checked">defines whether checkbox should be selected or unselected</param>
        private void ChkAll(bool @checked)
        {
            // chkTitle is disabled in the designer but is still set here; each assignment raises
            // CheckedChanged, so chkPatFam and chkDocCmt also update the limit box and ddbFlags.
            chkTitle.Checked = @checked;
            chkDocNoLink.Checked = @checked;
            chkAbst.Checked = @checked;
            chkImage.Checked = @checked;
            chkInv.Checked = @checked;
            chkApp.Checked = @checked;
            chkLegalStat.Checked = @checked;
            chkIPC.Checked = @checked;
            chkCpc.Checked = @checked;
            chkPatFam.Checked = @checked;
            chkCorpAbst.Checked = @checked;
            chkClaims.Checked = @checked;
            chkDescription.Checked = @checked;
            chkFigures.Checked = @checked;
            chkDirectory.Checked = @checked;
            chkDocCmt.Checked = @checked;
            chkEnableHighlighting.Checked = @checked;
            chkPdfLink.Checked = @checked;
            foreach (SipViewRow row in lstAddFlds.Rows)
            {
                row.Cells[0].Value = @checked;
            }

            foreach (ToolStripMenuItem mi in ddbFlags.Items)
            {
                mi.Checked = @checked;
            }
        }

        /// <summary>
        /// Disable Form
        /// </summary>
        /// <param name="enabled"></param>
        public void DisableForm(bool enabled)
        {
            // enabled true unlocks the controls and hides the progress bar; false locks them and
            // shows it. Unlocking enables nudMaxPatfamCnt and ddbFlags whatever the state of
            // chkPatFam and chkDocCmt.
            btnOk.Enabled = enabled;
            btnChkAll.Enabled = enabled;
            btnFamilyView.Enabled = enabled;
            btnTemplate.Enabled = enabled;
            lstAddFlds.Enabled = enabled;
            chkCorpAbst.Enabled = enabled;
            chkDocCmt.Enabled = enabled;
            txtExportTitleInfo.Enabled = enabled;
            chkDirectory.Enabled = enabled;
            gbExportDetails.Enabled = enabled;
            chkDescription.Enabled = enabled;
            chkClaims.Enabled = enabled;
            chkDocNoLink.Enabled = enabled;
            chkApp.Enabled = enabled;
            chkIPC.Enabled = enabled;
            chkCpc.Enabled = enabled;
            chkAbst.Enabled = enabled;
            chkLegalStat.Enabled = enabled;
            chkFigures.Enabled = enabled;
            chkInv.Enabled = enabled;
            chkImage.Enabled = enabled;
            chkEnableHighlighting.Enabled = enabled;
            chkPdfLink.Enabled = enabled;
            nudMaxPatfamCnt.Enabled = enabled;
            ddbFlags.Enabled = enabled;
            progBar.Visible = !enabled;

        }

        private void LoadOptFrmSvr()
        {
            // The stored option string holds one digit per option: positions 0 to 17 are the
            // checkboxes in the order below, 18 to 20 the template flags, and from 21 one digit
            // per drop-down item.
            ServerUserOptions sUsrOpt = new ServerUserOptions(m_usr.Id);
            String sOptStr = sUsrOpt.get_ValStr("NewWordExp_Opt");
            // Shorter strings keep the defaults. Example: 4 statuses plus 3 fixed entries give 7
            // items, so at least 28 characters are needed; longer strings are read and the extra
            // characters ignored.
            if (sOptStr.Length < 21+ddbFlags.Items.Count)
            {
                return;
            }

            //load CheckBoxes value 
            chkTitle.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[0])));
            // Each character goes through Convert.ToInt32, so a non-digit throws a
            // FormatException; any non-zero digit counts as checked.
            chkAbst.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[1])));
            chkImage.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[2])));
            chkApp.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[3])));
            chkInv.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[4])));
            chkLegalStat.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[5])));
            chkIPC.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[6])));
            chkPatFam.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[7])));
            chkDocNoLink.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[8])));
            chkCorpAbst.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[9])));
            chkClaims.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[10])));
            chkDescription.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[11])));
            chkFigures.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[12])));
            chkDocCmt.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[13])));
            chkDirectory.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[14])));
            chkEnableHighlighting.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[15])));
            chkCpc.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[16])));
            chkPdfLink.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[17])));
            Options.Word.CreateDirectory = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[18])));
            Options.Word.CreateHeader = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[19])));
            Options.Word.CreateFooter = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[20])));
            Int16 i = 1;
            foreach (ToolStripMenuItem mi in ddbFlags.Items)
            {

                // i starts at 1, so the first item reads index 21 and the last index 20 plus the
                // item count.
                mi.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(sOptStr[20 + i])));
                i = (Int16)(i + 1);
            }
            // NumericUpDown rejects values outside 0 to 65000 with an exception, so the stored
            // count must lie in that range.
            nudMaxPatfamCnt.Value = sUsrOpt.get_ValNum("NewWordExp_OptFamCnt");
            txtExportTitleInfo.Text = sUsrOpt.get_ValStr("NewWordExp_Footer");
            Options.Word.TemplatePath = sUsrOpt.get_ValStr("NewWordExp_TemplatePath");
        }

        private void SveOptToSvr()
        {
            // Writes the same layout LoadOptFrmSvr reads; changing the order or count of options
            // here requires the same change there, including the minimum length.
            ServerUserOptions sUsrOpt = new ServerUserOptions(m_usr.Id);
            String sOptStr = null;
            string sCmtStr = "";
            foreach (ToolStripMenuItem mi in ddbFlags.Items)
            {
                // One 0 or 1 digit per drop-down item, in item order, appended after the 21 fixed
                // positions.
                sCmtStr = sCmtStr + Convert.ToInt32(mi.Checked);
            }
            sOptStr = Convert.ToInt32(chkTitle.Checked).ToString() + Convert.ToInt32(chkAbst.Checked).ToString() + Convert.ToInt32(chkImage.Checked).ToString() + Convert.ToInt32(chkApp.Checked).ToString() + Convert.ToInt32(chkInv.Checked).ToString() + Convert.ToInt32(chkLegalStat.Checked).ToString() + Convert.ToInt32(chkIPC.Checked).ToString() + Convert.ToInt32(chkPatFam.Checked).ToString() + Convert.ToInt32(chkDocNoLink.Checked).ToString() + Convert.ToInt32(chkCorpAbst.Checked).ToString() + Convert.ToInt32(chkClaims.Checked).ToString() + Convert.ToInt32(chkDescription.Checked).ToString() + Convert.ToInt32(chkFigures.Checked).ToString() + Convert.ToInt32(chkDocCmt.Checked).ToString() + Convert.ToInt32(chkDirectory.Checked).ToString() + Convert.ToInt32(chkEnableHighlighting.Checked).ToString() + Convert.ToInt32(chkCpc.Checked).ToString() + Convert.ToInt32(chkPdfLink.Checked).ToString() + Convert.ToInt32(Options.Word.CreateDirectory).ToString() + Convert.ToInt32(Options.Word.CreateHeader).ToString() + Convert.ToInt32(Options.Word.CreateFooter).ToString() + sCmtStr;
            sUsrOpt.set_ValStr("NewWordExp_Opt",sOptStr);
            sUsrOpt.set_ValNum("NewWordExp_OptFamCnt",Convert.ToInt32(nudMaxPatfamCnt.Value));
            sUsrOpt.set_ValStr("NewWordExp_Footer", txtExportTitleInfo.Text);
            sUsrOpt.set_ValStr("NewWordExp_TemplatePath",Options.Word.TemplatePath);
            // All four values are sent together after they are set.
            sUsrOpt.Upload();
        }

        private void btnSettings_Click(object sender, EventArgs e)
        {
            // Copies the control states into a settings value and opens a separate settings form
            // for this user; gs.Lnk takes chkDocNoLink as is, not inverted as ExportLink is, and
            // no PDF link state is passed.
            SettingsSave.Value gs = new SettingsSave.Value();
            gs.Ab = chkAbst.Checked;
            gs.App = chkApp.Checked;
            gs.Clms = chkClaims.Checked;
            gs.CorpAb = chkCorpAbst.Checked;
            gs.Descrpt = chkDescription.Checked;
            gs.Drctry = chkDirectory.Checked;
            gs.DoCom = chkDocCmt.Checked;
            gs.Fml = chkPatFam.Checked;
            gs.Fig = chkFigures.Checked;
            gs.FtNme = txtExportTitleInfo.Text;
            gs.HiLight = chkEnableHighlighting.Checked;
            gs.Img = chkImage.Checked;
            gs.Inv = chkInv.Checked;
            gs.Ipc = chkIPC.Checked;
            gs.Cpc = chkCpc.Checked;
            gs.LglSta = chkLegalStat.Checked;
            gs.Lnk = chkDocNoLink.Checked;
            gs.MaxCnt = (int)nudMaxPatfamCnt.Value;
            gs.Ttl = chkTitle.Checked;

            SettingsSave.FormSettings svgFrm = new SettingsSave.FormSettings(gs,m_usr.Id);
            svgFrm.ShowDialog();
        }

        private void chkDocCmt_CheckedChanged(object sender, EventArgs e)
        {
            // Keeps ddbFlags' enabled state in step with chkDocCmt whenever the user, ChkAll or
            // the restored options change it.
            IsCheckedDoc();
        }
    }
}
