/*
 * Loads the segment tree and the user, group and permission data from the server into shared
 * static stores, then hands the grids, tree and filter controls to a UserGroup object that drives
 * the group and user views. LoadInfoFromServer clears all four stores before LoadTree and LoadPms
 * refill them, and the tree is loaded first so that permission rows can look up their segments.
 * The group and user buttons forward to usrGrp. Segment edits go to SvrComm and are followed by a
 * full reload that reselects a segment. The maximize view points usrGrp at frmBigView's controls
 * and points it back when that form closes.
 */
using System;
using System.Drawing;
using System.Data;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using LicenceInfo;
using SipServerComm;

namespace InAdmin
{
    public partial class frmSgtAdmin : Form
    {
        /// <summary>
        /// Null until the first maximize click; kept so that frmBig_FormClosing can copy the big
        /// view's filter state back.
        /// </summary>
        private frmBigView frmBig = null;
        /// <summary>
        /// Wraps tcLst once Init has run; its ActSgtId carries the selected segment across reloads.
        /// </summary>
        private Tree tLst = new Tree();
        /// <summary>
        /// Raises Reload, which triggers a full LoadData, so changes made through usrGrp refresh
        /// every view.
        /// </summary>
        private UserGroup usrGrp = new UserGroup();
        public frmSgtAdmin()
        {
            Application.EnableVisualStyles();
            Control.CheckForIllegalCrossThreadCalls = false;
            InitializeComponent();
            // Closing this form ends the whole process through Environment.Exit.
            this.Disposed += new EventHandler(frmSgtAdmin_Disposed);
            this.usrGrp.Reload += new UserGroup.ReloadHandler(usrGrp_Reload);
            tcLst.DrawMode = TreeViewDrawMode.Normal;
            LoadData();
            ReloadImage(true);
        }
        private void usrGrp_Reload()
        {
            LoadData();
        }
        private void LoadData()
        {
            // The selected segment id is read before the stores are cleared and the tree is
            // rebuilt, then written back so the same segment stays selected after the reload.
            long ActSgt = 0;
            if (tLst != null)
                ActSgt = tLst.ActSgtId;
            LoadInfoFromServer();
            tLst.ActSgtId = ActSgt;
        }
        /// <summary>
        /// Reloads and selects the given segment, then expands the selected node; if no node is
        /// selected after setting ActSgtId, the Expand call throws.
        /// </summary>
        private void LoadData(long actSgtId)
        {
            LoadInfoFromServer();
            tLst.ActSgtId = actSgtId;
            tcLst.SelectedNode.Expand();
        }
        private void LoadInfoFromServer()
        {
            // All stores are emptied before refilling so entries from an earlier load cannot mix
            // with the new ones; LoadTree must come before LoadPms because permission rows resolve
            // segments by id.
            Segment.Clear();
            Permission.Clear();
            Group.Clear();
            Person.Clear();
            GC.Collect();
            lstGrp.Rows.Clear();
            lstUsr.Rows.Clear();
            LoadTree();
            LoadPms();
        }
        private void LoadPms()
        {
            // One pms response holds four tables, read in this order: usr, inusrgrp, inusrgrprel,
            // insgtpms.
            MyXml x = new MyXml();
            // Laden der users
            x.SetSource(SvrComm.GetInfo(SvrComm.RequestType.pms));
            x.SetTable("usr");
            while (!x.EOF)
            {
                // The Person is not kept in a local variable here; later code finds it through
                // Person.GetPersonById.
                Person p = new Person();
                p.id = Convert.ToInt32(x.GetValue("usrid"));
                p.userName = x.GetValue("usrnme");
                p.name = x.GetValue("nme");
                p.preNme = x.GetValue("prenme");
                p.email = x.GetValue("email");
                x.MoveNext();
            }
            Person.AddUnknownToAll();
            //Laden der Gruppen
            x.SetTable("inusrgrp");
            while (!x.EOF)
            {
                Group g = new Group();
                g.id = Convert.ToInt32(x.GetValue("usrgrpid"));
                g.grpNme = x.GetValue("grpterm");
                // The owner is resolved against the users loaded just above, so the usr table must
                // be read before the group table.
                g.owner = Person.GetPersonById(Convert.ToInt32(x.GetValue("owner")));
                x.MoveNext();
            }
            //Laden der usr <-> grp Beziehung
            x.SetTable("inusrgrprel");
            while (!x.EOF)
            {
                // Ids are parsed with Convert.ToInt32 and then widened to long, so a value outside
                // the int range throws instead of loading.
                long UsrGrpId = Convert.ToInt32(x.GetValue("usrgrpid"));
                long UsrId = Convert.ToInt32(x.GetValue("usrid"));
                Person p = Person.GetPersonById(UsrId);
                Group g = Group.GetGroupById(UsrGrpId);
                p.AddToGroup(g);
                x.MoveNext();
            }
            //Laden der Segmente <-> grp Beziehung
            x.SetTable("insgtpms");
            while (!x.EOF)
            {
                long SgtId = Convert.ToInt32(x.GetValue("sgtid"));
                Segment sgt = Segment.GetSegmentById(SgtId);
                long UsrGrpId = Convert.ToInt32(x.GetValue("usrgrpid"));
                Group g = Group.GetGroupById(UsrGrpId);
                Permission perm = new Permission();
                perm.perm = Convert.ToInt32(x.GetValue("pms"));
                perm.sgt = sgt;
                perm.grp = g;
                // The viewer value becomes 0 when it is "-" or cannot be parsed, and becomes the
                // parsed number otherwise: "-" gives 0, "17" gives 17 and "abc" gives 0 through
                // the catch.
                try
                {
                    string viewer = x.GetValue("viewer");
                    if (viewer == "-")
                        perm.viewer = 0;
                    else
                        perm.viewer = long.Parse(viewer);
                }
                catch
                {
                    perm.viewer = 0;
                }
                sgt.permissions.Add(g, perm);
                x.MoveNext();
            }
            // usrGrp is bound to this form's controls only after every table is loaded.
            this.usrGrp.Init(lstGrp, lstUsr, ctrlDsc, tLst, txtUsrFlt, rbShowAllUsr, rbShowGroupUsr, rbShowPermissionUsr, txGrpFlt);
        }
        private void LoadTree()
        {
            MyXml x = new MyXml();
            // Laden der Segmente
            x.SetSource(SvrComm.GetInfo(SvrComm.RequestType.tree));
            x.SetTable("sgt");
            while (!x.EOF)
            {
                // A row whose parid is 100000001 becomes Segment.topSgt, and every other row is
                // linked to its parent through Segment.GetSegmentById.
                long SgtId = Convert.ToInt32(x.GetValue("id"));
                long SgtParId = Convert.ToInt32(x.GetValue("parid"));
                Segment sgt = Segment.GetSegmentById(SgtId);
                sgt.famCnt = long.Parse(x.GetValue("famcnt"));
                sgt.dsc = x.GetValue("dsc");
                sgt.name = x.GetValue("txt");
                sgt.cmt = x.GetValue("cmt");
                if (SgtParId == 100000001)
                {
                    Segment.topSgt = sgt;
                }
                else
                {
                    sgt.par = Segment.GetSegmentById(SgtParId);
                }
                x.MoveNext();
            }
            // Builds the tcLst nodes from the segments loaded above.
            tLst.Init(tcLst);
        }
        private void frmSgtAdmin_Disposed(object sender, EventArgs e)
        {
            Environment.Exit(0);
        }
        private void btnReload_Click(object sender, EventArgs e)
        {
            ReloadImage(true);
            LoadData();
            ReloadImage(false);
        }
        private void ReloadImage(bool show)
        {

        }
        private void btnShowBigView_Click(object sender, EventArgs e)
        {
            // Each click creates a new frmBigView. usrGrp switches to its grids and filters, while
            // ctrlDsc and tLst stay shared, and this form stays disabled until the big view
            // closes.
            this.frmBig = new frmBigView();
            this.frmBig.FormClosing += new FormClosingEventHandler(frmBig_FormClosing);
            this.usrGrp.Init(frmBig.lstGrp, frmBig.lstUsr, ctrlDsc, tLst, frmBig.txtUsrFlt, frmBig.rbShowAllUsr, frmBig.rbShowGroupUsr, frmBig.rbShowPermissionUsr, frmBig.txtGrpFlt);
            if (this.tLst.tcLst.SelectedNode != null)
            {
                frmBig.lblSgt.ForeColor = Color.Black;
                frmBig.lblSgt.Text = this.tLst.tcLst.SelectedNode.Text;
            }
            else
            {
                frmBig.lblSgt.ForeColor = Color.Red;
                frmBig.lblSgt.Text = "NO SEGMENT SELECTED";
            }
            // The user filter text and radio choice are copied so the big view opens with the same
            // user filter.
            frmBig.txtUsrFlt.Text = this.txtUsrFlt.Text;
            frmBig.rbShowAllUsr.Checked = this.rbShowAllUsr.Checked;
            frmBig.rbShowGroupUsr.Checked = this.rbShowGroupUsr.Checked;
            frmBig.rbShowPermissionUsr.Checked = this.rbShowPermissionUsr.Checked;
            this.Enabled = false;
            frmBig.Show(this);
        }
        private void frmBig_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Mirrors the open step: re-enables this form, points usrGrp back at its own controls,
            // then copies the filter state back from the big view.
            this.Enabled = true;
            this.usrGrp.Init(lstGrp, lstUsr, ctrlDsc, tLst, txtUsrFlt, rbShowAllUsr, rbShowGroupUsr, rbShowPermissionUsr, txGrpFlt);
            this.txtUsrFlt.Text = frmBig.txtUsrFlt.Text;
            this.rbShowAllUsr.Checked = frmBig.rbShowAllUsr.Checked;
            this.rbShowGroupUsr.Checked = frmBig.rbShowGroupUsr.Checked;
            this.rbShowPermissionUsr.Checked = frmBig.rbShowPermissionUsr.Checked;
        }
        private void btnAddGrp_Click(object sender, EventArgs e)
        {
            this.usrGrp.AddGroup();
        }

        private void btnDelGrp_Click(object sender, EventArgs e)
        {
            this.usrGrp.RemoveGroup();
        }

        private void btnCopyGrp_Click(object sender, EventArgs e)
        {
            this.usrGrp.CopyGroup();
        }

        private void btnRemoveUser_Click(object sender, EventArgs e)
        {
            this.usrGrp.RemoveUser();
        }

        private void btnAddUser_Click(object sender, EventArgs e)
        {
            this.usrGrp.AddUser();
        }

        private void btnShowSgt_Click(object sender, EventArgs e)
        {
            this.usrGrp.FindSegment(txtFindSgt.Text);
        }

        private void txtFindSgt_KeyDown(object sender, KeyEventArgs e)
        {
            // Pressing Enter in the search box runs the same search as the Show button.
            if(e.KeyValue == (int)Keys.Enter)
                this.usrGrp.FindSegment(txtFindSgt.Text);
        }

        private void tcLst_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            // A node's Name holds its segment id as text; -99 marks a node created by Add Segment
            // that is not yet stored on the server.
            TreeNode t = e.Node;
            long sgtId = long.Parse(t.Name);
            // Label is null when the user cancels the edit; in that case nothing is sent to the
            // server.
            if (e.Label != null)
            {
                t.Text = e.Label;
                // Strips a trailing count such as "(3)" from the edited label, so "Motors (3)" is
                // saved as "Motors ". One or more digits are matched, so "(12)" is stripped too. The length of
                // the last match is cut from the end of the label, wherever that match sits.
                MatchCollection matches = Regex.Matches(t.Text, @"\(+[0-9]+\)");
                if (matches.Count > 0)
                {
                    t.Text = t.Text.Substring(0, t.Text.Length - matches[matches.Count - 1].Length);
                }
                // A new segment is sent with id -99, and the reload selects its parent, read from
                // the still-selected temporary node. A rename is saved by id, and the reload
                // reselects the same segment.
                if (sgtId == -99)
                {
                    SvrComm.AddNewSegment(t.Text,sgtId);
                    LoadData(long.Parse(tcLst.SelectedNode.Parent.Name));
                }
                else
                {
                    SvrComm.SetSegmentName(t.Text, sgtId);
                    LoadData(long.Parse(tcLst.SelectedNode.Name)); 
                }
            }
            // The temporary -99 node is removed whether the edit was saved or cancelled, so it
            // never remains in the tree.
            if (sgtId == -99)
                t.Remove();
        }

        private void textExportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Assumes a node is selected; with no selection, SelectedNode is null and this line
            // throws.
            long ActId = long.Parse(tcLst.SelectedNode.Name);
            Segment sgt = Segment.GetSegmentById(ActId);
            Export.exportSgt(sgt);
        }

        private void sgtAddToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (tcLst.SelectedNode != null)
            {
                // Adds a temporary segment with id -99 under the selected node and starts a label
                // edit on it; tcLst_AfterLabelEdit then saves the segment or discards it.
                long parentId = long.Parse(tcLst.SelectedNode.Name);
                SipServerSegment newSgt = new SipServerSegment(-99, parentId, "", "");
                Segment s = Segment.GetSegmentById(newSgt.Id);
                s.id = -99;
                s.name = "";
                s.par = Segment.GetSegmentById(parentId);
                TreeNode parNode = tLst.GetNode(parentId);
                TreeNode childNode = Segment.AddSegmentToTreeView(s, parNode,tcLst);
                tcLst.BeginUpdate();
                tcLst.SelectedNode = childNode;
                tcLst.EndUpdate();
                tcLst.LabelEdit = true;
                childNode.EnsureVisible();
                // The text is cleared so the edit starts from an empty label.
                childNode.Text = "";
                childNode.BeginEdit();
            }
        }

        private void sgtRemToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Nothing happens when no node is selected or when the selected node has no parent, so
            // the root cannot be deleted.
            if (tcLst.SelectedNode == null || tcLst.SelectedNode.Parent == null)
                return;
            long SgtId = long.Parse(tcLst.SelectedNode.Name);
            long ParSgtId = long.Parse(tcLst.SelectedNode.Parent.Name);
            DialogResult res = MessageBox.Show(null, "Do you really want to delete segment: '" +
                this.tcLst.SelectedNode.Text + "' and all its child segments?", "Are you sure?", MessageBoxButtons.YesNo);
            if(res == DialogResult.Yes)
            {
                // The reload selects the parent, because the deleted segment and its children no
                // longer exist.
                SvrComm.DeleteSegment(SgtId);
                LoadData(ParSgtId);
            }
        }
    }
}
