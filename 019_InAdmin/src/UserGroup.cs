/*
 * Runs an admin page built from a group grid, a user grid, a segment tree and a description box.
 * It keeps these controls in step with the in-memory lists of groups, persons and permissions, and
 * sends most changes to the server through SvrComm. Init stores the controls, rebinds the event
 * handlers and fills both grids through Load. Clicking a segment fills the group grid's permission
 * columns and then computes each user's effective rights, which are posted back to the UI thread.
 * Clicking a group ticks its members and bolds the segments it can reach. Adding, copying and
 * renaming rows all insert or select a row, start an edit, and attach a one-shot CellEndEdit
 * handler that commits the change and then detaches itself.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;

namespace InAdmin
{
    class UserGroup
    {
        /// <summary>
        /// Search text for segments. FindSegment sets it, and tLst_GotNode reads it when called
        /// with option 3.
        /// </summary>
        private string sgtSrchTerm = "";
        /// <summary>
        /// The group name as it was before an F2 rename. RenameGroup writes it back when the new
        /// name is empty, unchanged or refused by the server.
        /// </summary>
        private string lastCellValue = "";
        /// <summary>
        /// Row key written to column 6 of a new user row, so CheckUser and SetCellValue can find
        /// that row before the server id is known. It is incremented before each use, so the first
        /// new row gets 10000001.
        /// </summary>
        private long newUserId = 10000000;

        /// <summary>
        /// A 2000 ms timer whose Elapsed handler calls Init again. Init arms it only when clearing
        /// the group grid throws, and disarms it on the next successful pass, so Init retries every
        /// two seconds until the grid can be cleared.
        /// </summary>
        private System.Timers.Timer tmr = new System.Timers.Timer(2000);

        /// <summary>
        /// The control fields below are assigned only in Init. Every other method reads them, so
        /// Init must run before any of them is used.
        /// </summary>
        private Tree tLst;
        private DataGridView grpLst;
        private DataGridView usrLst;
        private RichTextBox ctrlDsc;
        private TextBox txtUsrFlt;
        private TextBox txtGrpFlt;
        private RadioButton rbShowAll;
        private RadioButton rbShowGroup;
        private RadioButton rbShowPerm;

        public delegate void ReloadHandler();
        /// <summary>
        /// Raised, queued on the group grid's thread, after the server accepts a group copy.
        /// </summary>
        public event ReloadHandler Reload; // Reload Eventdelegate
        
        
        
        
        
        
        /// <summary>
        /// Stores the controls, (re)subscribes the handlers and reloads both grids. Group grid
        /// layout: column 0 name, columns 1–5 deny/read/assign/write/admin, column 6 viewer, column
        /// 7 group id. User grid layout: column 0 member tick, 1 user name, 2 name, 3 prename, 4
        /// email, 5 rights text, 6 user id. Each handler is removed before it is added, so repeated
        /// calls, including those from the timer, leave a single subscription per event.
        /// </summary>
        public void Init(DataGridView iGrpLst, DataGridView iUsrLst, RichTextBox iCtrlDsc, Tree iTcLst, TextBox iTxtUsrFlt, RadioButton iShowAll, RadioButton iShowGroup, RadioButton iShowPermission, TextBox iTxtGrpFlt)
        {
            //Save the unattended References
            rbShowAll = iShowAll;
            rbShowGroup = iShowGroup;
            rbShowPerm = iShowPermission;
            txtUsrFlt = iTxtUsrFlt;
            txtGrpFlt = iTxtGrpFlt;
            tLst = iTcLst;
            grpLst = iGrpLst;
            usrLst = iUsrLst;
            ctrlDsc = iCtrlDsc;

            //Stop timer
            
            
            try
            {
                // On success the retry timer is switched off. If clearing the rows throws, the
                // catch block re-arms the timer and returns before any handler is bound.
                tmr.Enabled = false;
                grpLst.Rows.Clear();
            }
            catch
            {
                // Removing the handler before adding it keeps exactly one Elapsed subscription
                // however many retries happen.
                tmr.Elapsed -= new System.Timers.ElapsedEventHandler(tmr_Elapsed);
                tmr.Elapsed += new System.Timers.ElapsedEventHandler(tmr_Elapsed);
                tmr.Enabled = true;
                return;
            }
            // The user grid is cleared only after the group grid was cleared without error. Load
            // then refills both grids.
            usrLst.Rows.Clear();


            //Setup page
            rbShowAll.CheckedChanged -= new System.EventHandler(filter_changed);
            rbShowAll.CheckedChanged += new System.EventHandler(filter_changed);
            rbShowGroup.CheckedChanged -= new System.EventHandler(filter_changed);
            rbShowGroup.CheckedChanged += new System.EventHandler(filter_changed);
            rbShowPerm.CheckedChanged -= new System.EventHandler(filter_changed);
            rbShowPerm.CheckedChanged += new System.EventHandler(filter_changed);
            
            
            txtGrpFlt.TextChanged -= new System.EventHandler(txtGrpFlt_TextChanged);
            txtGrpFlt.TextChanged += new System.EventHandler(txtGrpFlt_TextChanged);
            txtUsrFlt.TextChanged -= new System.EventHandler(txtUsrFlt_TextChanged);
            txtUsrFlt.TextChanged += new System.EventHandler(txtUsrFlt_TextChanged);

            tLst.GotNode -= new Tree.NodeGetHandler(tLst_GotNode);
            tLst.GotNode += new Tree.NodeGetHandler(tLst_GotNode);
            tLst.Click -= new Tree.NodeClickHandler(tLst_Click);
            tLst.Click += new Tree.NodeClickHandler(tLst_Click);

            grpLst.KeyDown -= new KeyEventHandler(grpLst_KeyDown);
            grpLst.KeyDown += new KeyEventHandler(grpLst_KeyDown);
            grpLst.CellClick -= new DataGridViewCellEventHandler(grpLst_CellClick);
            grpLst.CellClick += new DataGridViewCellEventHandler(grpLst_CellClick);
            grpLst.Click -= new EventHandler(grpLst_Click);
            grpLst.Click += new EventHandler(grpLst_Click);
            grpLst.Resize -= new EventHandler(grpLst_Resize);
            grpLst.Resize += new EventHandler(grpLst_Resize);

            usrLst.Resize -= new EventHandler(usrLst_Resize);
            usrLst.Resize += new EventHandler(usrLst_Resize);
            usrLst.Click -= new EventHandler(usrLst_Click);
            usrLst.Click += new EventHandler(usrLst_Click);
            usrLst.CellClick -= new DataGridViewCellEventHandler(usrLst_CellClick);
            usrLst.CellClick += new DataGridViewCellEventHandler(usrLst_CellClick);

            //Load Groups
            Load();
            // If a segment is already active in the tree, its click is replayed so the
            // description, group permissions and user rights match that segment after the reload.
            if (tLst.ActSgtId > 0)
            {
                tLst_Click(tLst.ActSgtId, 0);
            }

            //Resize the Columns
            ResizeUser();
            // Columns are sized after loading, because whether a vertical scrollbar shows depends
            // on how many rows were added.
            ResizeGroup();
        }

        /// <summary>
        /// Runs on a timer thread, so it queues Init to the grid's UI thread. Init re-enters with
        /// the references saved on the previous call.
        /// </summary>
        private void tmr_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            grpLst.BeginInvoke(new MethodInvoker(delegate { Init(grpLst,usrLst,ctrlDsc,tLst,txtUsrFlt,rbShowAll,rbShowGroup,rbShowPerm,txtGrpFlt); }));
        }



        /// <summary>
        /// Rebuilds both grids from Group.allGroups and Person.allPersons. Group rows get only a
        /// name and an id; their permission cells stay null until ShowPms fills them. User rows
        /// start unticked with an empty rights cell until ShowUsrPms runs, and the user id is
        /// stored as a string in column 6.
        /// </summary>
        private void Load()
        {
            //Clear List
            grpLst.Rows.Clear();


            //Insert all known Groups
            foreach (Group g in Group.allGroups)
            {
                // Eight cells to match the group grid's columns, with name in column 0 and id in
                // column 7.
                object[] Rows = new object[8];
                Rows[0] = g.grpNme; // Name
                Rows[7] = g.id;
                grpLst.Rows.Add(Rows);
            }
            // Groups are sorted by name and users by user name (column 1) after each grid is
            // filled.
            grpLst.Sort(grpLst.Columns[0], System.ComponentModel.ListSortDirection.Ascending);


            //Insert all known Users
            foreach (Person p in Person.allPersons)
            {
                object[] Rows = new object[7];
                Rows[0] = false;
                Rows[1] = p.userName;
                Rows[2] = p.name;
                Rows[3] = p.preNme;
                Rows[4] = p.email;
                Rows[5] = "";
                Rows[6] = p.id.ToString();
                usrLst.Rows.Add(Rows);
            }
            usrLst.Sort(usrLst.Columns[1], System.ComponentModel.ListSortDirection.Ascending);
            
            //Color the TcLst
            SetTreeIcons();
        }



        /// <summary>
        /// Starts a copy of the selected group. A row with an empty name, the source row's
        /// permission cells and id 0 is inserted at the source's index, which pushes the source
        /// down by one. Editing then begins on the new name cell, and MakeGroupCopy commits or
        /// discards the copy when the edit ends. With no selected row, nothing happens.
        /// </summary>
        public void CopyGroup()
        {
            if (grpLst.SelectedRows.Count == 0)
            {
                return;
            }
            DataGridViewRow orig = grpLst.SelectedRows[0];
            int cRow = 0;
            object[] Rows = new object[8];
            Rows[0] = "";
            Rows[1] = orig.Cells[1].Value;
            Rows[2] = orig.Cells[2].Value;
            Rows[3] = orig.Cells[3].Value;
            Rows[4] = orig.Cells[4].Value;
            Rows[5] = orig.Cells[5].Value;
            Rows[6] = orig.Cells[6].Value;
            Rows[7] = 0;
            cRow = orig.Index;
            // Example: with the source at index 3, the copy goes in at 3 and the source moves to
            // 4.
            grpLst.Rows.Insert(cRow, Rows);
            grpLst.CurrentCell = grpLst.Rows[cRow].Cells[0];
            grpLst.BeginEdit(false);
            grpLst.CellEndEdit-=new DataGridViewCellEventHandler(MakeGroupCopy);
            grpLst.CellEndEdit+=new DataGridViewCellEventHandler(MakeGroupCopy);
        }
        /// <summary>
        /// One-shot end-of-edit handler for CopyGroup. A non-blank name sends the source id and the
        /// new name to SvrComm.CopyGroup; on success Reload rebuilds the page. On refusal, or when
        /// the name is blank, the inserted row is removed, and any error from that removal is
        /// ignored. The handler always detaches itself at the end.
        /// </summary>
        public void MakeGroupCopy(object sender, DataGridViewCellEventArgs e)
        {
            DataGridViewCell cCell = grpLst.Rows[e.RowIndex].Cells[e.ColumnIndex];
            // Trimming only decides whether a name was entered. The untrimmed text is what is sent
            // to the server.
            if (cCell.Value.ToString().Trim().Length > 0)
            {
                // The source group is the row just below the edited one, because CopyGroup
                // inserted the copy above it.
                if (SvrComm.CopyGroup(Convert.ToInt32(grpLst.Rows[e.RowIndex + 1].Cells[7].Value), cCell.Value.ToString()))
                {
                    // Queued, so the grid finishes the key or click that ended the edit before
                    // its rows are rebuilt.
                    grpLst.BeginInvoke(Reload);
                }
                else
                {
                    try
                    {
                        grpLst.Rows.RemoveAt(e.RowIndex);
                    }
                    catch
                    {
                    }
                }

            }
            else
            {
                try
                {
                    grpLst.Rows.RemoveAt(e.RowIndex);
                }
                catch
                {
                }
            }
            grpLst.CellEndEdit -= new DataGridViewCellEventHandler(MakeGroupCopy);
        }

        //Rename the selected Group
        private void grpLst_KeyDown(object sender, KeyEventArgs e)
        {
            // The current name is saved first so it can be restored if the edit is rejected.
            if (e.KeyValue == (int)Keys.F2)
            { // Hit f2  
                // F2 does nothing without a selected row. Otherwise column 0 of the first selected
                // row becomes the current cell, so the edit targets the group name.
                if (grpLst.SelectedRows.Count > 0)
                {
                    lastCellValue = grpLst.SelectedRows[0].Cells[0].Value.ToString();
                    grpLst.CurrentCell = grpLst.SelectedRows[0].Cells[0];
                    grpLst.BeginEdit(false);
                    grpLst.CellEndEdit -= new DataGridViewCellEventHandler(RenameGroup);
                    grpLst.CellEndEdit += new DataGridViewCellEventHandler(RenameGroup);
                }

            }
        }
        /// <summary>
        /// One-shot end-of-edit handler for F2 renames. A null cell counts as empty, and a name
        /// equal to the old one after trimming also counts as empty. In both cases the old name is
        /// written back without asking the server. Otherwise SvrComm.RenameGroup is called; on
        /// success the matching Group is destroyed, renamed and added back to allGroups, and on
        /// refusal the old name is restored.
        /// </summary>
        private void RenameGroup(object sender, DataGridViewCellEventArgs e)
        {
            DataGridViewCell cCell = grpLst.Rows[e.RowIndex].Cells[0];
            string cellVal = "";
            if (cCell.Value == null)
            {
                cellVal = "";
            }
            else
            {
                cellVal = cCell.Value.ToString().Trim();
            }
            // Example: old name "Sales" and typed " Sales " both trim to "Sales", so no rename is
            // sent.
            if (lastCellValue.Trim() == cellVal.Trim())
            {
                cellVal = "";
            }     
            
            if (cellVal.Length > 0)
            {
                // Group ids go through Convert.ToInt32, so an id outside the int range would throw
                // OverflowException here.
                long gId = Convert.ToInt32(grpLst.Rows[e.RowIndex].Cells[7].Value);
                if (SvrComm.RenameGroup(gId, cellVal))
                {
                    foreach (Group G in Group.allGroups)
                    {
                        if (G.id == gId)
                        {
                            G.Destroy();
                            G.grpNme = cellVal;
                            Group.allGroups.Add(G);
                            // The loop stops right after allGroups has been changed, so
                            // enumeration does not go on over the modified list.
                            break;
                        }
                    }
                }
                else
                {
                    cCell.Value = lastCellValue;
                }
            }
            else
            {
                cCell.Value = lastCellValue;
            }
            //Delete EventHandler
            grpLst.CellEndEdit -= new DataGridViewCellEventHandler(RenameGroup);
        }
        /// <summary>
        /// Removes the selected users, for super admins only. Ids come from column 6 of every
        /// selected row. With no selection nothing is sent. Only when SvrComm.SetUsrNme(ids, true)
        /// succeeds is each Person destroyed and its row removed.
        /// </summary>
        public void RemoveUser()
        {
            if(User.superAdm)
            {
                ArrayList Users = new ArrayList();
                foreach (DataGridViewRow R in usrLst.SelectedRows)
                {
                    Users.Add(R.Cells[6].Value);
                }
                if (Users.Count > 0)
                {
                    if (SvrComm.SetUsrNme(Users, true))
                    {
                        for (int i = 0; i < Users.Count; i++)
                        {
                            // Column 6 holds the id as a string, so it is converted before the
                            // lookup.
                            long usrId = Convert.ToInt32(Users[i]);
                            Person P = Person.GetPersonById(usrId);
                            P.Destroy();
                        }
                        foreach (DataGridViewRow R in usrLst.SelectedRows)
                        {
                            usrLst.Rows.Remove(R);
                        }
                    }
                    
                }
            }
            else
            {
                MsgBox.Show("No Permission", "You must be a super admin to remove user");
            }
        }
        /// <summary>
        /// Deletes the first selected group, for super admins only. The server call with an empty
        /// name and the delete flag must return 1. Then every permission of that group is
        /// destroyed, the group is dropped from allGroups, its row is removed and the tree icons
        /// are redrawn, since segment icons depend on group permissions.
        /// </summary>
        public void RemoveGroup()
        {
            if (grpLst.SelectedRows.Count == 0)
            {
                return;
            }
            if (User.superAdm)
            {
                long gId = Convert.ToInt32(grpLst.SelectedRows[0].Cells[7].Value);
                if (SvrComm.SetGrpNme(gId, "", true) == 1)
                {
                    // Both loops run from the end, so removing an entry does not shift the indices
                    // of entries not yet visited.
                    for (int i = Permission.allPermissions.Count - 1; i > -1; i--)
                    {
                        Permission p = (Permission)Permission.allPermissions[i];
                        if (p.grp.id == gId)
                        {
                            p.Destroy();
                        }
                    }
                    for (int i = Group.allGroups.Count - 1; i > -1; i--)
                    {
                        Group g = (Group)Group.allGroups[i];
                        if (g.id == gId)
                        {
                            Group.allGroups.Remove(g);
                        }
                    }
                    grpLst.Rows.Remove(grpLst.SelectedRows[0]);
                    SetTreeIcons();
                }
            }
            else
            {
                MsgBox.Show("No Permission", "You must be a super admin to remove groups");
            }


        }
        

        //Add User
        public void AddUser()
        {
            // Allowed for super admins, and for users whose groups hold admin rights on at least
            // one segment. A blank row keyed by a fresh newUserId is inserted where the user can
            // see it, and editing starts on the user name cell. AddNewUser handles the end of the
            // edit.
            if ((User.superAdm) || (IsAnyAdmin()))
            {
                newUserId++;
                int cRow = 0;
                object[] Rows = new object[7];
                Rows[0] = false;
                Rows[1] = "";
                Rows[2] = "";
                Rows[3] = "";
                Rows[4] = "";
                Rows[5] = "";
                Rows[6] = newUserId.ToString();
                // Insert position: the selected row's index if that row is on screen, otherwise
                // the first displayed row, otherwise 0. Example: selected row scrolled away while
                // rows 12–30 are shown gives index 12.
                if (usrLst.SelectedRows.Count > 0)
                {
                    if (usrLst.SelectedRows[0].Displayed)
                    {
                        cRow = usrLst.SelectedRows[0].Index;
                    }
                    else
                    {
                        for (int i = 0; i < usrLst.Rows.Count; i++)
                        {
                            if (usrLst.Rows[i].Displayed)
                            {
                                cRow = i;
                                break;
                            }
                        }
                    }
                }
                else
                {
                    cRow = 0;
                }
                usrLst.Rows.Insert(cRow, Rows);
                usrLst.CurrentCell = usrLst.Rows[cRow].Cells[1];
                usrLst.BeginEdit(false);
                usrLst.CellEndEdit -= new DataGridViewCellEventHandler(AddNewUser);
                usrLst.CellEndEdit += new DataGridViewCellEventHandler(AddNewUser);
            }
        }
        /// <summary>
        /// One-shot end-of-edit handler for AddUser. A non-blank name starts CheckUser on a new
        /// thread, passing the name and the row key. A blank name shows a message and removes the
        /// row, ignoring any error from the removal.
        /// </summary>
        private void AddNewUser(object sender, DataGridViewCellEventArgs e)
        {
            DataGridViewCell cCell = usrLst.Rows[e.RowIndex].Cells[1];
            string cellVal = cCell.Value.ToString().Trim();
            
            if (cellVal.Length > 0)
            {
                // Element 0 is the typed name and element 1 the row key from column 6, which
                // CheckUser uses to find the row again.
                object[] vars = new object[3] { cellVal, usrLst.Rows[e.RowIndex].Cells[6].Value.ToString(), null };
                Thread th = new Thread(CheckUser);
                th.Start(vars);
            }
            else
            {
                MsgBox.Show("No value entered", "Please enter a valid name");
                try
                {
                    usrLst.Rows.RemoveAt(e.RowIndex);
                }
                catch
                {
                }
            }
            //Delete EventHandler
            usrLst.CellEndEdit -= new DataGridViewCellEventHandler(AddNewUser);
        }


        /// <summary>
        /// Looks up the typed user name on the server and fills the new row. The row first shows
        /// "checking". If the XML reply has a "result" table with a non-empty user name, the user
        /// is rejected in red as "user in list" when already loaded. Otherwise it is registered
        /// with SvrComm.SetUsrNme, and on success the row receives the server data and id. An empty
        /// user name shows "not found". If the server call fails or there is no result table, the
        /// row keeps "checking".
        /// </summary>
        public void CheckUser(object iPars)
        {
            MyXml MXml = new MyXml();
            string xmlStr = "";
            object[] pars = (object[])iPars;
            
            SetCellValue(Convert.ToInt32(pars[1]), "checking", Color.Black);
            if (SvrComm.CheckUser(pars[0].ToString().Trim(), out xmlStr))
            {
                MXml.SetSource(xmlStr);
                if (MXml.SetTable("result") != null)
                {
                    string userName = MXml.GetValue("usrnme");
                    string name = MXml.GetValue("nme");
                    string prenme = MXml.GetValue("prenme");
                    string email = MXml.GetValue("email");
                    string userId = MXml.GetValue("usrid");
                    
                    if (userName.Trim().Length > 0)
                    {
                        // The duplicate check uses the server's user id against Person.allPersons,
                        // not the typed name.
                        if (IsUsrInList(Convert.ToInt32(userId)))
                        {
                            SetCellValue(Convert.ToInt32(pars[1]), "user in list", Color.Red);
                            return;                            
                        }
                        ArrayList ul = new ArrayList();
                        ul.Add(userId);
                        if (SvrComm.SetUsrNme(ul, false))
                        {
                            foreach (DataGridViewRow R in usrLst.Rows)
                            {
                                if (R.Cells[6].Value.ToString() == pars[1].ToString())
                                {
                                    R.Cells[1].Value = userName;
                                    R.Cells[2].Value = name;
                                    R.Cells[3].Value = prenme;
                                    R.Cells[4].Value = email;
                                    // Rights start as "none", which the permission filter in
                                    // ShowFltrdUsr treats as having no rights.
                                    R.Cells[5].Value = "none";
                                    // From here the row is keyed by the real user id, so lookups
                                    // by the newUserId value no longer find it.
                                    R.Cells[6].Value = userId;
                                }
                            }
                            Person P = new Person();
                            P.userName = userName;
                            P.name = name;
                            P.preNme = prenme;
                            P.email = email;
                            P.id = Convert.ToInt32(userId);
                            Person.AddUnknownToAll();
                        }
                    }
                    else
                    {
                        SetCellValue(Convert.ToInt32(pars[1]), "not found", Color.Red);
                    }
                }
            }
        }
        /// <summary>
        /// Finds every row whose column 6 text equals usrId and shows a status. Columns 1–5 are
        /// recoloured, and the text is written into columns 2–5 only, so the typed user name in
        /// column 1 stays visible. Example: (10000001, "not found", Red) turns that row's details
        /// red.
        /// </summary>
        private void SetCellValue(long usrId, string val, Color clr)
        {
            foreach (DataGridViewRow R in usrLst.Rows)
            {
                if (R.Cells[6].Value.ToString() == usrId.ToString())
                {
                    R.Cells[1].Style.ForeColor = clr;
                    R.Cells[2].Style.ForeColor = clr;
                    R.Cells[3].Style.ForeColor = clr;
                    R.Cells[4].Style.ForeColor = clr;
                    R.Cells[5].Style.ForeColor = clr;
                    R.Cells[2].Value = val;
                    R.Cells[3].Value = val;
                    R.Cells[4].Value = val;
                    R.Cells[5].Value = val;
                }
            }
        }

        /// <summary>
        /// Linear scan of Person.allPersons by id.
        /// </summary>
        private bool IsUsrInList(long usrId)
        {
            bool r = false;
            foreach (Person p in Person.allPersons)
            {
                if (p.id == usrId)
                {
                    r = true;
                    break;
                }
            }
            return r;
        }
        //Add Group
        public void AddGroup()
        {

            // Same rights check and insert position as AddUser. The new row starts with an empty
            // name, the deny column ticked and id 0, and AddNewGroup handles the end of the edit.
            if ((User.superAdm) || (IsAnyAdmin()))
            {
                int cRow = 0;
                object[] Rows = new object[8];
                Rows[0] = "";
                Rows[1] = true;
                Rows[7] = 0;
                if (grpLst.SelectedRows.Count > 0)
                {
                    if (grpLst.SelectedRows[0].Displayed)
                    {
                        cRow = grpLst.SelectedRows[0].Index;
                    }
                    else
                    {
                        for (int i = 0; i < grpLst.Rows.Count; i++)
                        {
                            if (grpLst.Rows[i].Displayed)
                            {
                                cRow = i;
                                break;
                            }
                        }
                    }
                }
                else
                {
                    cRow = 0;
                }
                grpLst.Rows.Insert(cRow, Rows);
                grpLst.CurrentCell = grpLst.Rows[cRow].Cells[0];
                grpLst.BeginEdit(false);
                grpLst.CellEndEdit -= new DataGridViewCellEventHandler(AddNewGroup);
                grpLst.CellEndEdit += new DataGridViewCellEventHandler(AddNewGroup);
            }
        }
        /// <summary>
        /// One-shot end-of-edit handler for AddGroup. A non-blank name is sent with id 0, which the
        /// code treats as creating a group. The server returns the new id, or -1 on failure. On
        /// success the id goes into column 7 and a Group owned by the current user is added to
        /// allGroups. On failure the row is removed. A blank name shows a message and removes the
        /// row.
        /// </summary>
        private void AddNewGroup(object sender, DataGridViewCellEventArgs e)
        {
            DataGridViewCell cCell = grpLst.Rows[e.RowIndex].Cells[e.ColumnIndex];
            if (cCell.Value.ToString().Trim().Length > 0)
            {
                long grpId = SvrComm.SetGrpNme(0, cCell.Value.ToString(), false);
                
                if (grpId != -1)
                {
                    // The id is stored as a string; readers of column 7 use Convert.ToInt32, which
                    // accepts both strings and numbers.
                    grpLst.Rows[e.RowIndex].Cells[7].Value = grpId.ToString();
                    Group G = new Group();
                    G.id = grpId;
                    G.grpNme = cCell.Value.ToString();
                    G.owner = Person.GetPersonById(User.ID);
                    Group.allGroups.Add(G);


                }
                else
                {
                    grpLst.Rows.RemoveAt(e.RowIndex);
                }
            }
            else
            {
                MsgBox.Show("No value entered", "Please enter a valid name");
                try
                {
                    grpLst.Rows.RemoveAt(e.RowIndex);
                }
                catch
                {
                }
            }
            //Delete EventHandler
            grpLst.CellEndEdit -= new DataGridViewCellEventHandler(AddNewGroup);
        }

        /// <summary>
        /// Effective permission of a group on a segment: the larger of its own and its inherited
        /// level. Viewer is chosen the same way and returned through the out parameter. Inherited
        /// values are loaded first so the comparison uses current data. Example: own 2 and
        /// inherited 4 give 4; on a tie both branches pick the same value.
        /// </summary>
        public long GetPms(long sgtId, long grpId, out long viewer)
        {
            long retVal = 0;
            viewer = 0;
            Permission perm = Permission.GetPermissionBySegAndGrp(sgtId, grpId);
            perm.LoadInheritedPermissions();
            if (perm.perm >= perm.inheritedPerm)
            {
                retVal = perm.perm;
            }
            if (perm.inheritedPerm >= perm.perm)
            {
                retVal = perm.inheritedPerm;
            }
            if (perm.viewer >= perm.inheritedViewer)
            {
                viewer = perm.viewer;
            }
            if (perm.inheritedViewer >= perm.viewer)
            {
                viewer = perm.inheritedViewer;
            }
            return retVal;
        }





        private void SetTreeIcons()
        {
            tLst.SetTreeIcons();
        }

        


        /// <summary>
        /// Shows every user row when "all" is selected, otherwise only rows whose member tick in
        /// column 0 is set.
        /// </summary>
        private void ShowAllUser()
        {
            foreach (DataGridViewRow R in usrLst.Rows)
            {
                if (rbShowAll.Checked)
                {
                    R.Visible = true;
                }
                else
                {
                    if (Convert.ToBoolean(R.Cells[0].Value))
                    {
                        R.Visible = true;
                    }
                    else
                    {
                        R.Visible = false;
                    }
                }
            }
        }
        private void filter_changed(object sender, EventArgs e)
        {
            ShowFltrdUsr();
        }
        private void txtUsrFlt_TextChanged(object sender, EventArgs e)
        {
            ShowFltrdUsr();
        }
        
        /// <summary>
        /// Applies the user name filter and the radio choice together. A row matches when its user
        /// name contains the trimmed search text, ignoring case, or when the text is empty. A
        /// matching row is then shown for "all", for "group" when ticked as a member, and for
        /// "permission" when its rights text is not "none". Example: "mi" matches "Smith". An empty
        /// rights cell, as left by Load, counts as not "none".
        /// </summary>
        private void ShowFltrdUsr()
        {
            foreach (DataGridViewRow R in usrLst.Rows)
            {
                string UsrNme = R.Cells[1].Value.ToString();
                string Srch = txtUsrFlt.Text.Trim();
                if (UsrNme.IndexOf(Srch, StringComparison.OrdinalIgnoreCase) > -1 || Srch.Length == 0)
                {
                    R.Visible = (rbShowAll.Checked) || (rbShowGroup.Checked && Convert.ToBoolean(R.Cells[0].Value)) || (rbShowPerm.Checked && ((string)R.Cells[5].Value != "none"));
                }
                else
                {
                    R.Visible = false;
                }
            }
        }
        /// <summary>
        /// Group name filter with the same case-insensitive substring rule. An empty search shows
        /// every row.
        /// </summary>
        private void txtGrpFlt_TextChanged(object sender, EventArgs e)
        {
            foreach (DataGridViewRow R in grpLst.Rows)
            {
                string GrpNme = R.Cells[0].Value.ToString();
                string Srch = txtGrpFlt.Text.Trim();
                if (GrpNme.IndexOf(Srch, StringComparison.OrdinalIgnoreCase) > -1 || Srch.Length == 0)
                {
                    R.Visible = true;
                }
                else
                {
                    R.Visible = false;
                }
            }
        }
        /// <summary>
        /// Stores the term before asking the tree to search, because tLst_GotNode option 3 reads
        /// it.
        /// </summary>
        public void FindSegment(string iSgtSrchTerm)
        {
            sgtSrchTerm = iSgtSrchTerm;
            tLst.FindSegment();
        }
        /// <summary>
        /// Callback from the tree for a node. Option 1 resets the node to regular black text.
        /// Option 2 picks its icon from the segment's viewer groups and authorized groups. Option 3
        /// highlights it if it matches the segment search.
        /// </summary>
        void tLst_GotNode(TreeNode nde, long opt)
        {
            if (opt == 1)
            {
                Font f = new Font(tLst.tcLst.Font, FontStyle.Regular);
                nde.NodeFont = f;
                nde.ForeColor = Color.Black;
            }
            if (opt == 2)
            {
                int cIcon = 0;
                Segment S = Segment.GetSegmentById(Convert.ToInt32(nde.Name));
                ArrayList VGrps = S.GetViewerGroups(true);
                ArrayList GLst = S.GetAllAuthorizedGroups(1, true);
                Boolean HasViewer = VGrps.Count > 0;
                Boolean isAutonomous = GLst.Count > 0;
                // Icon order: 4 when there are viewer groups and famCnt exceeds 2000, 3 for viewer
                // and authorized groups, 1 for authorized groups only, 2 for viewer groups only, 0
                // otherwise. Example: one viewer group and famCnt 2500 gives 4 whatever the
                // authorized groups are.
                if (HasViewer && S.famCnt > 2000)
                {
                    cIcon = 4;
                }
                else if (HasViewer && isAutonomous)
                {
                    cIcon = 3;
                }
                else if (isAutonomous)
                {
                    cIcon = 1;
                }
                else if (HasViewer)
                {
                    cIcon = 2;
                }
                else
                {
                    cIcon = 0;
                }
                nde.ImageIndex = cIcon;
                nde.SelectedImageIndex = cIcon;
            }
            if(opt == 3)
            {
                string Srch = sgtSrchTerm.Trim();
                // A match requires a non-empty term. The node turns blue and it and every ancestor
                // are expanded, so the match becomes visible.
                if (nde.Text.IndexOf(Srch, StringComparison.OrdinalIgnoreCase) > -1 && Srch.Length > 0)
                {
                    nde.ForeColor = Color.Blue;
                    nde.Expand();
                    while (nde.Parent != null)
                    {
                        nde = nde.Parent;
                        nde.Expand();
                    }
                }
                else
                {
                    nde.ForeColor = Color.Black;
                }
            }
        }


        // Resize the usrLst depending if a scrollbar is needed
        void usrLst_Resize(object sender, EventArgs e)
        {
            ResizeUser();
            
        }
        /// <summary>
        /// Column 1 takes the width left over: grid width minus columns 0 and 2–5, minus 4, minus
        /// the scrollbar width when one is visible. Example: width 800 and other columns totalling
        /// 570 give 226, or 209 with a 17-pixel scrollbar.
        /// </summary>
        private void ResizeUser()
        {
            DataGridViewColumnCollection Cols = usrLst.Columns;

            VScrollBar sB = GetScrollBar(usrLst);
            if (sB == null)
            {

                Cols[1].Width = usrLst.Width - Cols[0].Width - Cols[2].Width - Cols[3].Width - Cols[4].Width - Cols[5].Width - 4;
            }
            else
            {
                Cols[1].Width = usrLst.Width - Cols[0].Width - Cols[2].Width - Cols[3].Width - Cols[4].Width - Cols[5].Width - 4 - GetScrollBar(usrLst).Width;
            }
        }
        // Resize the grpLst depending if a scrollbar is needed
        private void ResizeGroup()
        {
            DataGridViewColumnCollection Cols = grpLst.Columns;

            VScrollBar sB = GetScrollBar(grpLst);
            if (sB == null)
            {
                Cols[0].Width = grpLst.Width - Cols[1].Width - Cols[2].Width - Cols[3].Width - Cols[4].Width - Cols[5].Width - Cols[6].Width - 5;
            }
            else
            {
                Cols[0].Width = grpLst.Width - Cols[1].Width - Cols[2].Width - Cols[3].Width - Cols[4].Width - Cols[5].Width - Cols[6].Width - 5 - GetScrollBar(grpLst).Width;
            }
        }
        void grpLst_Resize(object sender, EventArgs e)
        {
            ResizeGroup();
        }
        /// <summary>
        /// Returns the last visible vertical scrollbar among the grid's child controls, or null
        /// when none is shown.
        /// </summary>
        private VScrollBar GetScrollBar(DataGridView ctrl)
        {
            VScrollBar vRet = null;
            foreach (Control c in ctrl.Controls)
            {
                if (c is VScrollBar && c.Visible == true)
                {
                    vRet = (VScrollBar)c;
                }
            }
            return vRet;
        }


        // When clicking another Segment in the SegLst show the Description, the Permissions of the Groups and the Permissions of the Users
        void tLst_Click(long sgtId, long idx)
        {
            ShowDsc(sgtId);
            ShowPms(sgtId);
            RefreshUsrPms(sgtId);

        }

        /// <summary>
        /// User rights are started on a background thread, which queues them to the user grid's
        /// thread. Any earlier run is aborted first, so that results for the previously clicked
        /// segment do not overwrite the new ones.
        /// </summary>
        void RefreshUsrPms(long sgtId)
        {
            try
            {
                if (usrPmsTh != null && usrPmsTh.IsAlive)
                {
                    usrPmsTh.Abort();
                }
            }
            catch
            {
            }
            // ShowUsrPms posts itself to the UI thread straight away, so this thread lives only
            // long enough to queue that work.
            usrPmsTh = new Thread(ShowUsrPms);
            usrPmsTh.Start(sgtId);
        }


        /// <summary>
        /// The most recent rights thread, kept so RefreshUsrPms can stop it before starting a new
        /// one.
        /// </summary>
        private Thread usrPmsTh;
        
        // When clicking a Group show new Users on the usrgrp Tab and new Segments in TreeView
        Nullable<Int64> lastSelGrpId = null;
        /// <summary>
        /// On a click on a different group: blank new group rows are dropped, the tree shows the
        /// segments this group can reach, the group's members are ticked, and the user filter is
        /// reapplied. Any exception is swallowed.
        /// </summary>
        void grpLst_Click(object sender, EventArgs e)
        {
            try
            {
                if (grpLst.SelectedRows.Count > 0)
                {
                    long cId = Convert.ToInt32(grpLst.SelectedRows[0].Cells[7].Value);
                    if (lastSelGrpId == null)
                    {
                        lastSelGrpId = -1;
                    }
                    if (lastSelGrpId != cId || lastSelGrpId == null)
                    {
                        lastSelGrpId = cId;
                        RemoveEmptyRows(false);
                        ShowSegments(cId);
                        ShowUsr(cId);
                        ShowFltrdUsr();
                    }
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Removes rows whose name cell (column 1 for users, column 0 for groups) is blank, such as
        /// rows left over from abandoned adds. Any exception ends the sweep and is ignored.
        /// </summary>
        private void RemoveEmptyRows(Boolean isUsrLst)
        {
            DataGridView dgv;
            int cell;
            if(isUsrLst)
            {
                dgv = usrLst;
                cell = 1;
            }
            else
            {
                dgv = grpLst;
                cell = 0;
            }
            try
            {
                foreach (DataGridViewRow R in dgv.Rows)
                {
                    if (R.Cells[cell].Value.ToString().Trim().Length == 0)
                    {
                        dgv.Rows.RemoveAt(R.Index);
                    }
                }
            }
            catch
            {
            }
        }


        /// <summary>
        /// Sets a group's permission on the active segment by clicking. Header clicks, clicks with
        /// no active segment, and columns 0 and 7 are ignored. The caller must be a super admin or
        /// an admin of the active segment or one of its ancestors. Columns 1–5 act as one choice:
        /// the clicked box is set and the other four are cleared. Column 6 toggles viewer on its
        /// own. The admin column is reserved for super admins.
        /// </summary>
        private void grpLst_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex == -1)
            {
                return;
            }
            int cCol = e.ColumnIndex;
            long gId = System.Convert.ToInt32(grpLst.Rows[e.RowIndex].Cells[7].Value);
            long sgtId = tLst.ActSgtId;
            long pms = 0;
            long viewer = 0;
            if (sgtId == 0)
            {
                return;
            }
            if (IsAdminInActSgt() || User.superAdm)
            {
                if (cCol == 1 || cCol == 2 || cCol == 3 || cCol == 4 || cCol == 5 || cCol == 6)
                {
                    DataGridViewRow cRow = grpLst.Rows[e.RowIndex];
                    DataGridViewCell cCell = cRow.Cells[cCol];
                    if (cCol == 5 && !User.superAdm)
                    {
                        MsgBox.Show("No Permission", "You must be a super admin to set the permission to admin");
                        return;
                    }
                    if (cCol == 6)
                    {
                        if (System.Convert.ToBoolean(cCell.Value))
                        {
                            cCell.Value = false;
                        }
                        else
                        {
                            cCell.Value = true;
                        }
                    }
                    else
                    {
                        for (int i = 1; i < 6; i++)
                        {
                            cRow.Cells[i].Value = false;
                        }
                        cCell.Value = true;
                    }

                    // The first ticked column sets the level: deny 0, read 1, assign 2, write 4,
                    // admin 8. Example: clicking write while viewer is ticked sends level 4 with
                    // viewer 1, which GetTxtPms shows as "write view".
                    if (System.Convert.ToBoolean(cRow.Cells[1].Value))
                    {
                        pms = 0;
                    }
                    else if (System.Convert.ToBoolean(cRow.Cells[2].Value))
                    {
                        pms = 1;
                    }
                    else if (System.Convert.ToBoolean(cRow.Cells[3].Value))
                    {
                        pms = 2;
                    }
                    else if (System.Convert.ToBoolean(cRow.Cells[4].Value))
                    {
                        pms = 4;
                    }
                    else if (System.Convert.ToBoolean(cRow.Cells[5].Value))
                    {
                        pms = 8;
                    }
                    if (System.Convert.ToBoolean(cRow.Cells[6].Value))
                    {
                        viewer = 1;
                    }
                    else
                    {
                        viewer = 0;
                    }
                    // The server is updated first. The local permission, the tree icons and the
                    // group's segment highlighting follow.
                    SvrComm.SetSvrGrpPms(gId, sgtId, pms, viewer);
                    ChangeGrpPms(gId, sgtId, pms, viewer);
                    SetTreeIcons();
                    ShowSegments(gId);
                }
            }
        }


        /// <summary>
        /// Writes the new level and viewer flag into the local permission, then makes every
        /// permission of the group reload its inherited values, since one segment's change can
        /// affect the values inherited by others.
        /// </summary>
        private void ChangeGrpPms(long grpId, long sgtId, long pms, long viewer)
        {

            Permission P = Permission.GetPermissionBySegAndGrp(sgtId, grpId);
            P.perm = pms;
            P.viewer = viewer;
            System.Collections.ArrayList perms = Permission.GetPermissionsByGrp(grpId);
            foreach (Permission p in perms)
            {
                p.ReLoadInheritedPermissions();
            }
        }


        /// <summary>
        /// Toggles a user's membership in the selected group when the tick in column 0 is clicked.
        /// It needs a selected group and the same admin rights as grpLst_CellClick. Once the tick
        /// is flipped, an unticked box means the user is dropped from the group.
        /// </summary>
        private void usrLst_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex == -1)
            {
                return;
            }
            if (e.ColumnIndex != 0)
            {
                return;
            }
            if (grpLst.SelectedRows.Count == 0)
            {
                return;
            }
            long gId = System.Convert.ToInt32(grpLst.SelectedRows[0].Cells[7].Value);
            if (IsAdminInActSgt() || User.superAdm)
            {
                bool dropUser = false;
                ArrayList uLst = new ArrayList();
                if (Convert.ToBoolean(usrLst.Rows[e.RowIndex].Cells[0].Value))
                {
                    usrLst.Rows[e.RowIndex].Cells[0].Value = false;
                }
                else
                {
                    usrLst.Rows[e.RowIndex].Cells[0].Value = true;
                }

                uLst.Add(usrLst.Rows[e.RowIndex].Cells[6].Value.ToString());
                if (Convert.ToBoolean(usrLst.Rows[e.RowIndex].Cells[0].Value))
                {
                    dropUser = false;
                }
                else
                {
                    dropUser = true;
                }
                SetUsrToGrp(gId, uLst, dropUser);
            }
        }
        private void usrLst_ItemCheck(object sender, ItemCheckEventArgs e)
        {
        }
        /// <summary>
        /// Updates the local Person memberships first, then sends the same list to the server. The
        /// list holds ids as strings, which is why each one is parsed.
        /// </summary>
        private void SetUsrToGrp(long grpId, ArrayList uLst, Boolean dropUsr)
        {
            if (dropUsr)
            {
                Group g = Group.GetGroupById(grpId);                
                foreach (string usrId in uLst)
                {
                    long id = long.Parse(usrId);
                    Person p = Person.GetPersonById(id);
                    p.RemoveFromGroup(g);
                }
            }
            else
            {                
                Group g = Group.GetGroupById(grpId);        
                foreach (string usrId in uLst)
                {
                    long id = long.Parse(usrId);
                    Person p = Person.GetPersonById(id);
                    p.AddToGroup(g);
                }
            }
            SvrComm.SetUsrToGrp(grpId, uLst, dropUsr);
        }


        /// <summary>
        /// True if the current user is an admin of the active segment or of any ancestor node,
        /// whose Name holds the segment id. Returns false when the active segment has no node in
        /// the tree.
        /// </summary>
        private Boolean IsAdminInActSgt()
        {
            bool r = false;
            if(IsAdminSgt(tLst.ActSgtId))
            {
                r = true;
            }
            else
            {
                TreeNode nde = tLst.GetNode(tLst.ActSgtId);
                if (nde != null)
                {
                    while (nde.Parent != null)
                    {
                        nde = nde.Parent;
                        if (IsAdminSgt(Convert.ToInt32(nde.Name)))
                        {
                            r = true;
                            break;
                        }
                    }
                }
                else
                {
                    return false;
                }
            }
            return r;
        }
        /// <summary>
        /// Reloads the current user's Person, then checks each of their groups' permission on the
        /// segment, after refreshing inherited values. Returns on the first group with admin
        /// rights.
        /// </summary>
        private Boolean IsAdminSgt(long sgtId)
        {
            User.usr = Person.GetPersonById(User.ID);
            foreach (Group g in User.usr.groups)
            {
                Permission p = Permission.GetPermissionBySegAndGrp(sgtId, g.id);
                p.ReLoadInheritedPermissions();
                if (p.IsAdmin(true))
                {
                    return true; //A group of that User has the permission of owner
                }
            }
            return false; // No group of that user has the permission to alter the group in question.
        }
        /// <summary>
        /// True if any permission of any of the current user's groups counts as admin. This gates
        /// AddUser and AddGroup for users who are not super admins.
        /// </summary>
        private Boolean IsAnyAdmin()
        {
            User.usr = Person.GetPersonById(User.ID);
            foreach (Group g in User.usr.groups)
            {
                System.Collections.ArrayList pms = Permission.GetPermissionsByGrp(g.id);
                foreach (Permission p in pms)
                {
                    if (p.IsAdmin(false))
                    {
                        return true; //A group of that User has the permission of owner
                    }
                }
            }
            return false; // No group of that user has the permission to alter the group in question.
        }
        /// <summary>
        /// Compares the group's owner with the current user's Person.
        /// </summary>
        private Boolean IsGrpAdmin(long grpId)
        {
            Group g = Group.GetGroupById(grpId);
            return g.owner.Equals(User.usr);
        }
        /// <summary>
        /// Bolds the names of the groups the given user belongs to and resets the others to
        /// regular.
        /// </summary>
        private void ShowGroup(long usrId)
        {
            foreach (DataGridViewRow R in grpLst.Rows)
            {
                Font f = new Font(grpLst.Font, FontStyle.Regular);
                long grpId = Convert.ToInt32(R.Cells[7].Value);
                if (IsUsrInGrp(usrId, grpId))
                {
                    f = new Font(grpLst.Font, FontStyle.Bold);
                }
                R.Cells[0].Style.Font = f;
            }
        }
        /// <summary>
        /// Blank new user rows are dropped first, so a new row whose name was left empty does not
        /// survive a click elsewhere.
        /// </summary>
        void usrLst_Click(object sender, EventArgs e)
        {
            RemoveEmptyRows(true);
            if (usrLst.SelectedRows.Count > 0)
            {
                ShowGroup(Convert.ToInt32(usrLst.SelectedRows[0].Cells[6].Value));
            }
        }

        /// <summary>
        /// Highest effective permission of the group across all segments. Returns 0 when there are
        /// no segments.
        /// </summary>
        private long GetHighestgrpPms(long grpId)
        {
            long r = 0;
            foreach (Segment S in Segment.allSegments)
            {
                long sPms = GetPms(S.id, grpId);
                if (sPms > r)
                {
                    r = sPms;
                }
            }
            return r;
        }
        
        //Get the Permissions of the Users
        void ShowUsrPms(object iSgtId)
        {
            try
            {
                if (usrLst.InvokeRequired)
                {
                    usrLst.BeginInvoke(new ParameterizedThreadStart(ShowUsrPms), iSgtId);
                    return;
                }
                // The argument must be a boxed long; RefreshUsrPms passes one.
                long sgtId = (long)iSgtId;
                foreach (DataGridViewRow R in usrLst.Rows)
                {
                    Segment s = Segment.GetSegmentById(sgtId);
                    long usrId = Convert.ToInt32(R.Cells[6].Value);
                    Person P = Person.GetPersonById(usrId);
                    long Pms = 0;
                    long viewer = 0;
                    foreach (Group G in P.groups)
                    {
                        Permission p = Permission.GetPermissionBySegAndGrp(sgtId, G.id);
                        p.LoadInheritedPermissions();
                        if (p.perm > Pms)
                        {
                            Pms = p.perm;
                        }
                        if (p.inheritedPerm > Pms)
                        {
                            Pms = p.inheritedPerm;
                        }
                        if (p.viewer > viewer)
                        {
                            viewer = p.viewer;
                        }
                        if (p.inheritedViewer > viewer)
                        {
                            viewer = p.inheritedViewer;
                        }
                    }
                    R.Cells[5].Value = GetTxtPms(Pms, viewer);
                }
                ShowFltrdUsr();
            }
            catch
            {
            }
        }
        /// <summary>
        /// Looks up both objects by id and asks the person whether they belong to the group.
        /// </summary>
        private Boolean IsUsrInGrp(long usrId, long grpId)
        {
            Person p = Person.GetPersonById(usrId);
            Group g = Group.GetGroupById(grpId);
            return p.IsMemberOf(g);
        }

        /// <summary>
        /// Maps levels 0, 1, 2, 4 and 8 to "none", "read", "assign", "write" and "admin". Any other
        /// level leaves the text empty. A positive viewer value appends " view", so (0, 1) gives
        /// "none view".
        /// </summary>
        private string GetTxtPms(long pms, long viewer)
        {
            string retVal = "";
            if (pms == 0)
            {
                retVal = "none";

            }
            else if (pms == 1)
            {
                retVal = "read";
            }
            else if (pms == 2)
            {
                retVal = "assign";
            }
            else if (pms == 4)
            {
                retVal = "write";
            }
            else if (pms == 8)
            {
                retVal = "admin";
            }
            if(viewer > 0)
            {
                retVal += " view";
            }
            return retVal;
        }

        //Search all Users in the selected Group and mark them in usrLst
        private void ShowUsr(long grpId)
        {
            foreach (DataGridViewRow R in usrLst.Rows)
            {
                R.Cells[0].Value = false;
            }
            Group G = Group.GetGroupById(grpId);
            foreach (Person p in G.GetMember())
            {
                foreach (DataGridViewRow R in usrLst.Rows)
                {
                    if (Convert.ToInt32(R.Cells[6].Value) == p.id)
                    {
                        R.Cells[0].Value = true;
                    }
                }
            }
        }
        /// <summary>
        /// Resets the tree font, then bolds each segment node on which the group's permission is
        /// not deny. The node turns green when the group is a viewer, or red when it is a viewer
        /// and famCnt is at least 2000. Each node's text is refreshed and all its ancestors are
        /// expanded. Exceptions on a single node are ignored.
        /// </summary>
        private void ShowSegments(long grpId)
        {
            tLst.SetFontStd();
            foreach (Segment s in Segment.allSegments)
            {
                TreeNode T = tLst.GetNode(s.id);
                if (T != null)
                {
                    Permission p = Permission.GetPermissionBySegAndGrp(s.id, grpId);
                    if (!p.IsDeny(false))
                    {
                        try
                        {
                            T.NodeFont = new Font(T.NodeFont, FontStyle.Bold);
                            if (p.IsViewer(false))
                            {
                                T.ForeColor = Color.Green;
                                if (s.famCnt >= 2000)
                                {
                                    T.ForeColor = Color.Red;
                                }
                            }
                            T.Text = s.ToString();
                            TreeNode P = T;
                            while (P.Parent != null)
                            {
                                P = P.Parent;
                                P.Expand();
                            }
                        }
                        catch
                        {
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Fills permission columns 1–6 of every group row from that group's permission on the
        /// given segment.
        /// </summary>
        private void ShowPms(long sgtId)
        {
            //For each Group look if the actual Segment has permissions for this Group and show them
            foreach (DataGridViewRow R in grpLst.Rows)
            {
                long grpId = System.Convert.ToInt32(R.Cells[7].Value);
                Permission P = Permission.GetPermissionBySegAndGrp(sgtId, grpId);
                R.Cells[1].Value = P.IsDeny(true);
                R.Cells[2].Value = P.IsRead(true);
                R.Cells[3].Value = P.IsAssign(true);
                R.Cells[4].Value = P.IsWrite(true);
                R.Cells[5].Value = P.IsAdmin(true);
                R.Cells[6].Value = P.IsViewer(true);
            }
        }
        /// <summary>
        /// Same as the three-argument GetPms, with the viewer value discarded.
        /// </summary>
        public long GetPms(long sgtId, long grpId)
        {
            long v = 0;
            return GetPms(sgtId, grpId, out v);
        }
        /// <summary>
        /// Shows the segment's description text in the description box.
        /// </summary>
        private void ShowDsc(long sgtId)
        {
            Segment S = Segment.GetSegmentById(sgtId);
            ctrlDsc.Text = S.dsc;
        }

    }
}
