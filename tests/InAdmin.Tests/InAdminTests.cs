/*
 * Drives InAdmin's real forms on the fixture's single UI thread, reaching private controls and
 * handlers by reflection. It checks what the forms show and the requests TestServer records by
 * procedure number. Every step goes through fx.Ui because controls may only be touched on their
 * own thread, and values filled in after a server answer are polled with fx.WaitFor. Fixture,
 * server and open forms are shared by the whole collection, so tests compare request counts or the
 * last request, and Admin reloads from the server, whose answers never change.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace InAdmin.Tests
{
    /// <summary>
    /// InAdmin's jobs through its own screens, against TestServer: the login, the administration
    /// screen with its tree and grids, the changes it sends, the big view and the export.
    /// </summary>
    [Collection("InAdmin")]
    public class InAdminTests
    {
        /// <summary>
        /// One instance for the whole InAdmin collection, passed in by xUnit; logins, open forms
        /// and the request log carry over between tests.
        /// </summary>
        private readonly InAdminFixture fx;

        public InAdminTests(InAdminFixture fx)
        {
            this.fx = fx;
        }

        /// <summary>
        /// Reads an instance field of any visibility by name; a wrong name makes GetField return
        /// null and GetValue throw NullReferenceException.
        /// </summary>
        private static T Get<T>(object obj, string field)
        {
            return (T)obj.GetType().GetField(field, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance).GetValue(obj);
        }

        /// <summary>
        /// Looks up a static field on InAdmin.&lt;type&gt; in frmLogin's assembly, so program
        /// statics such as the logged-in user or the export presets can be read and set.
        /// </summary>
        private static FieldInfo Static(string type, string field)
        {
            return typeof(frmLogin).Assembly.GetType("InAdmin." + type).GetField(field, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Static);
        }

        /// <summary>
        /// Calls a control's protected On... handler with the given event args, so the form's own
        /// handling runs without a real mouse or key event.
        /// </summary>
        private static void Raise(Control ctrl, string method, EventArgs e)
        {
            ctrl.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance, null, new Type[] { e.GetType() }, null).Invoke(ctrl, new object[] { e });
        }

        /// <summary>
        /// Builds a new login form each time and returns it whatever happens: a refused login
        /// leaves it shown, a good one hides it and opens a frmSgtAdmin.
        /// </summary>
        private frmLogin Login(string name, string pw)
        {
            return fx.Ui(() =>
            {
                frmLogin f = new frmLogin();
                f.Show();
                Get<TextBox>(f, "txtUsrNme").Text = name;
                Get<TextBox>(f, "txtPw").Text = pw;
                Get<Button>(f, "btnLogin").PerformClick();
                return f;
            });
        }

        private int AdminCount()
        {
            return fx.Ui(() => Application.OpenForms.OfType<frmSgtAdmin>().Count());
        }

        /// <summary>
        /// The open administration screen (logged in as admin if none is open yet), reloaded from
        /// the server, with the given segment selected.
        /// </summary>
        private frmSgtAdmin Admin(long sgtId)
        {
            // Only the first open administration screen is used; the reload fetches the rights
            // (61) again, undoing grid changes left by earlier tests.
            if (AdminCount() == 0) Login("admin", "pw");
            frmSgtAdmin adm = fx.Ui(() => Application.OpenForms.OfType<frmSgtAdmin>().First());
            fx.Ui(() =>
            {
                Get<Button>(adm, "btnReload").PerformClick();
                TreeView tree = Get<TreeView>(adm, "tcLst");
                // Tree nodes are keyed by the segment id as text; Find searches every level, and
                // [0] throws if the id is not in the tree.
                tree.SelectedNode = tree.Nodes.Find(sgtId.ToString(), true)[0];
            });
            return adm;
        }

        private DataGridViewRow Row(DataGridView grid, int col, string text)
        {
            // The first row whose cell in that column shows the text; First throws when none does,
            // failing the test.
            return fx.Ui(() => grid.Rows.Cast<DataGridViewRow>().First(r => Convert.ToString(r.Cells[col].Value) == text));
        }

        private bool[] Pms(DataGridViewRow row)
        {
            // The six right columns; an empty cell counts as false through Convert.ToBoolean.
            return fx.Ui(() => Enumerable.Range(1, 6).Select(i => Convert.ToBoolean(row.Cells[i].Value)).ToArray());
        }

        /// <summary>
        /// Ends the grid's running edit with the given text, as typing it and leaving the cell does.
        /// </summary>
        private void Type(DataGridView grid, string text)
        {
            fx.Ui(() =>
            {
                // Needs a cell already in edit mode, opened by a button, F2 or a click; otherwise
                // EditingControl is null.
                grid.EditingControl.Text = text;
                grid.EndEdit();
            });
        }

        [Fact]
        public void LoginRefusesAnEmptyNameAndOpensTheAdministrationForAUser()
        {
            int before = AdminCount();
            // The empty name still reaches the server, which answers procedure 9 with return code
            // -1.
            frmLogin refused = Login("", "");
            Assert.True(fx.Ui(() => refused.Visible));
            Assert.Equal(before, AdminCount());
            // The fixture's watcher closed the error dialog and kept its title and control texts.
            Assert.Contains(fx.DialogTexts, t => t.StartsWith("Login failed"));
            // The message client's error dialog (IxsaLix DialogBox) ends its ShowDialog with Hide,
            // which under Mono leaves the other windows disabled; they are enabled again here.
            fx.Ui(() => { foreach (Form f in Application.OpenForms) f.Enabled = true; });

            frmLogin login = Login("admin", "pw");
            // A good login hides the login form instead of leaving it shown.
            Assert.False(fx.Ui(() => login.Visible));
            Assert.Equal(before + 1, AdminCount());
            Assert.Contains("usrnme=\"admin\" pw=\"pw\"", fx.Server.Sent(9).Last());
            // Program.loginUsr is filled from the server's answer: usrid 11, and super admin
            // because TestServer sends issuperadm 1 only for the name admin.
            object usr = Static("Program", "loginUsr").GetValue(null);
            Assert.Equal("admin", Get<string>(usr, "usrNme"));
            Assert.Equal(11, Get<int>(usr, "usrId"));
            Assert.True(Get<bool>(usr, "superAdm"));
        }

        [Fact]
        public void AdministrationShowsTheTreeTheGroupRightsAndTheUsers()
        {
            frmSgtAdmin adm = Admin(2);
            // Node texts are the segment title followed by its family count in brackets, from the
            // server's txt and famcnt.
            TreeNode top = fx.Ui(() => Get<TreeView>(adm, "tcLst").Nodes[0]);
            Assert.Equal("All (10)", fx.Ui(() => top.Text));
            // Only direct children; Cells (22) hangs under Batteries.
            Assert.Equal(new[] { "Batteries (2500)", "Motors (4)" }, fx.Ui(() => top.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray()));
            // The description box shows the dsc of the selected segment 2.
            Assert.Equal("Electric motors", fx.Ui(() => Get<RichTextBox>(adm, "ctrlDsc").Text));

            // Columns deny, read, assign, write, admin, viewer; Admins inherit admin from All.
            DataGridView groups = Get<DataGridView>(adm, "lstGrp");
            // The server gives Engineers pms 1 and viewer 1 on segment 2, shown as read and
            // viewer.
            Assert.Equal(new[] { false, true, false, false, false, true }, Pms(Row(groups, 0, "Engineers")));
            Assert.Equal(new[] { false, false, false, false, true, false }, Pms(Row(groups, 0, "Admins")));

            DataGridView users = Get<DataGridView>(adm, "lstUsr");
            DataGridViewRow meier = Row(users, 1, "bmeier");
            // The rights text in column 5 is filled in later than the row, so it is polled; bmeier
            // is in Engineers and so gets read and view on Motors.
            Assert.True(fx.WaitFor(() => Convert.ToString(meier.Cells[5].Value) == "read view"));
            Assert.Equal(new object[] { "Meier", "Berta", "berta@net.example" }, fx.Ui(() => new[] { meier.Cells[2].Value, meier.Cells[3].Value, meier.Cells[4].Value }));
            Assert.Equal("none", fx.Ui(() => Row(users, 1, "cweber").Cells[5].Value));
        }

        [Fact]
        public void ChangedGroupRightIsSent()
        {
            frmSgtAdmin adm = Admin(3);
            DataGridView groups = Get<DataGridView>(adm, "lstGrp");
            DataGridViewRow engineers = Row(groups, 0, "Engineers");
            // On segment 3 Engineers have no rights yet, so clicking cell 4 checks write alone.
            fx.Ui(() => Raise(groups, "OnCellClick", new DataGridViewCellEventArgs(4, engineers.Index)));

            Assert.Equal(new[] { false, false, false, true, false, false }, Pms(engineers));
            // Procedure 66 carries the group's new rights for this segment; write alone is sent as
            // pms 4, with viewer 0.
            Assert.Contains("grpid=\"22\" sgtid=\"3\" pms=\"4\" viewer=\"0\"", fx.Server.Sent(66).Last());
        }

        [Fact]
        public void UsersAndGroupsAreNamedJoinedAndCopied()
        {
            frmSgtAdmin adm = Admin(1);
            DataGridView groups = Get<DataGridView>(adm, "lstGrp");
            DataGridView users = Get<DataGridView>(adm, "lstUsr");

            // A user added by login name: looked up (20), then registered (67).
            fx.Ui(() => Get<Button>(adm, "btnAddUser").PerformClick());
            // btnAddUser left a new row in edit mode; the typed login name is looked up, and the
            // answer's usrid 14 lands in cell 6.
            Type(users, "dkraus");
            Assert.True(fx.WaitFor(() => users.Rows.Cast<DataGridViewRow>().Any(r => Convert.ToString(r.Cells[6].Value) == "14" && Convert.ToString(r.Cells[1].Value) == "dkraus")));
            Assert.Contains("usrnme=\"dkraus\"", fx.Server.Sent(20).Last());
            Assert.Contains("isdrop=\"false\"", fx.Server.Sent(67).Last());
            Assert.Contains("usrid=\"14\"", fx.Server.Sent(67).Last());

            // A group renamed with F2 (111).
            DataGridViewRow engineers = Row(groups, 0, "Engineers");
            fx.Ui(() =>
            {
                engineers.Selected = true;
                // F2 on the selected row opens its name cell; ending the edit sends 111 with the
                // group id and new name, and the cell keeps it.
                Raise(groups, "OnKeyDown", new KeyEventArgs(Keys.F2));
            });
            Type(groups, "Developers");
            Assert.Contains("grpid=\"22\" newname=\"Developers\"", fx.Server.Sent(111).Last());
            Assert.Equal("Developers", fx.Ui(() => engineers.Cells[0].Value));

            // A user put into the selected group (69).
            DataGridViewRow weber = Row(users, 1, "cweber");
            // Cell 0 is the membership box for the selected group, still 22; cweber is user 13.
            fx.Ui(() => Raise(users, "OnCellClick", new DataGridViewCellEventArgs(0, weber.Index)));
            Assert.True(fx.Ui(() => Convert.ToBoolean(weber.Cells[0].Value)));
            Assert.Contains("grpid=\"22\" isdrop=\"false\"", fx.Server.Sent(69).Last());
            Assert.Contains("usrid=\"13\"", fx.Server.Sent(69).Last());

            // A group copied under a new name (110), then the screen reloads.
            int loads = fx.Server.Sent(61).Count;
            fx.Ui(() =>
            {
                Row(groups, 0, "Admins").Selected = true;
                // Copy takes the selected group, Admins (21), and opens a name cell for editing.
                Get<Button>(adm, "btnCopyGrp").PerformClick();
            });
            Type(groups, "Admins 2");
            Assert.Contains("grpid=\"21\" newname=\"Admins 2\"", fx.Server.Sent(110).Last());
            Assert.True(fx.WaitFor(() => fx.Server.Sent(61).Count == loads + 1));
        }

        [Fact]
        public void RenamedSegmentIsSentWithoutItsCountAndTheTopSegmentIsNotDeleted()
        {
            frmSgtAdmin adm = Admin(3);
            TreeView tree = Get<TreeView>(adm, "tcLst");
            TreeNode batteries = fx.Ui(() => tree.SelectedNode);
            // The new label is given as typed, count included; the bracketed count is cut off
            // before the title is sent, leaving the space before it.
            fx.Ui(() => Raise(tree, "OnAfterLabelEdit", new NodeLabelEditEventArgs(batteries, "Cells (2500)")));
            // 75: the segment's details
            Assert.Contains("<sgtid>3</sgtid><title>Cells </title>", fx.Server.Sent(75).Last());

            // The delete entry on the top segment asks nothing and sends nothing.
            int sent = fx.Server.Sent(50).Count;
            // Selects the top node All and uses its delete entry; tree loads (50) are counted
            // before and after.
            fx.Ui(() =>
            {
                tree.SelectedNode = tree.Nodes[0];
                Get<ToolStripMenuItem>(adm, "sgtRemToolStripMenuItem").PerformClick();
            });
            Assert.Equal(sent, fx.Server.Sent(50).Count);
        }

        [Fact]
        public void AddUserRightAfterTheLoadNeedsOnlyAGroupWithTheAdminRight()
        {
            // As after a start: no user checked yet, and the one logged in (11, in Admins) no super admin.
            Static("User", "usr").SetValue(null, null);
            // With User.usr cleared, adler gets usrid 11 and issuperadm 0; user 11 is in Admins,
            // which the server gives pms 8 on All, shown as the admin right.
            Login("adler", "pw");
            // Last is the screen this login just opened; admin's earlier screen may still be open.
            frmSgtAdmin adm = fx.Ui(() => Application.OpenForms.OfType<frmSgtAdmin>().Last());
            DataGridView users = Get<DataGridView>(adm, "lstUsr");
            int rows = fx.Ui(() => users.Rows.Count);
            fx.Ui(() => Get<Button>(adm, "btnAddUser").PerformClick());
            // The added row shows the group's admin right was enough to add a user.
            Assert.Equal(rows + 1, fx.Ui(() => users.Rows.Count));

            // The empty name drops the row; the other tests go on as the super admin.
            Type(users, "");
            Login("admin", "pw");
        }

        [Fact]
        public void BigViewShowsTheGridsOfTheSelectedSegment()
        {
            frmSgtAdmin adm = Admin(2);
            // The big view opens for the selected Motors and disables the administration screen
            // while open; Single also fails if an earlier one was left open.
            fx.Ui(() => Get<Button>(adm, "btnShowBigView").PerformClick());
            frmBigView big = fx.Ui(() => Application.OpenForms.OfType<frmBigView>().Single());
            Assert.Equal("Motors (4)", fx.Ui(() => big.lblSgt.Text));
            Assert.False(fx.Ui(() => adm.Enabled));
            Assert.Equal(new[] { false, true, false, false, false, true }, Pms(Row(big.lstGrp, 0, "Engineers")));
            // Three rows, one for each user in the server's answer.
            Assert.Equal(3, fx.Ui(() => big.lstUsr.Rows.Count));

            fx.Ui(() => big.Close());
            Assert.True(fx.Ui(() => adm.Enabled));
            // Closing re-enables the owner, and its group grid still holds Admins and Engineers.
            Assert.Equal(2, fx.Ui(() => Get<DataGridView>(adm, "lstGrp").Rows.Count));
        }

        [Fact]
        public void GroupsThatCouldNotBeClearedAreLoadedAgainOnTheWindowsThread()
        {
            frmSgtAdmin adm = Admin(1);
            DataGridView groups = Get<DataGridView>(adm, "lstGrp");
            int uiThread = fx.Ui(() => System.Threading.Thread.CurrentThread.ManagedThreadId);
            int loadThread = 0;
            int clears = 0;
            // The reload clears the group grid, loads, and clears it again in UserGroup.Init. That
            // second clearing fails once, so the screen tries Init again later.
            DataGridViewRowsRemovedEventHandler failOnce = (s, e) => { if (++clears == 2) throw new InvalidOperationException("busy"); };
            // Records the thread of each row addition; it is read only after the wait below.
            DataGridViewRowsAddedEventHandler added = (s, e) => loadThread = System.Threading.Thread.CurrentThread.ManagedThreadId;
            fx.Ui(() =>
            {
                groups.RowsRemoved += failOnce;
                Get<Button>(adm, "btnReload").PerformClick();
                // added is attached only after PerformClick returns, so rows added during the
                // click itself are not recorded; the wait needs rows added later.
                groups.RowsAdded += added;
            });
            Assert.True(fx.WaitFor(() => loadThread != 0));
            fx.Ui(() =>
            {
                groups.RowsRemoved -= failOnce;
                groups.RowsAdded -= added;
            });
            // More than two clearings means Init ran again after the failure.
            Assert.True(clears > 2);
            Assert.Equal(uiThread, loadThread);
        }

        [Fact]
        public void UserRightsOfAClickedSegmentAreShownOnTheWindowsThread()
        {
            frmSgtAdmin adm = Admin(1);
            DataGridView users = Get<DataGridView>(adm, "lstUsr");
            int uiThread = fx.Ui(() => System.Threading.Thread.CurrentThread.ManagedThreadId);
            int shownThread = 0;
            // Column 5 holds the rights text; only its changes record the thread.
            DataGridViewCellEventHandler changed = (s, e) => { if (e.ColumnIndex == 5) shownThread = System.Threading.Thread.CurrentThread.ManagedThreadId; };
            fx.Ui(() =>
            {
                users.CellValueChanged += changed;
                TreeView tree = Get<TreeView>(adm, "tcLst");
                // Selecting segment 2 shows that segment's user rights, filled in after the
                // selection.
                tree.SelectedNode = tree.Nodes.Find("2", true)[0];
            });
            Assert.True(fx.WaitFor(() => shownThread != 0));
            fx.Ui(() => users.CellValueChanged -= changed);
            Assert.Equal(uiThread, shownThread);
        }

        [Fact]
        public void RemovedGroupLeavesTheSegmentWithTheSameId()
        {
            // The segment Cells has the id 22 of the group Engineers.
            frmSgtAdmin adm = Admin(1);
            DataGridView groups = Get<DataGridView>(adm, "lstGrp");
            // Deleting Engineers sends 68; the tree is then searched for key 22 in the same call.
            fx.Ui(() =>
            {
                Row(groups, 0, "Engineers").Selected = true;
                Get<Button>(adm, "btnDelGrp").PerformClick();
                TreeView tree = Get<TreeView>(adm, "tcLst");
                tree.SelectedNode = tree.Nodes.Find("22", true)[0];
            });
            Assert.Contains("isdrop=\"true\"", fx.Server.Sent(68).Last());
            // The description of Cells shows the segment node with id 22 is still found and
            // selected after the group's removal.
            Assert.Equal("Battery cells", fx.Ui(() => Get<RichTextBox>(adm, "ctrlDsc").Text));
        }

        [Fact]
        public void SegmentExportsToTextAndCsv()
        {
            frmSgtAdmin adm = Admin(1);
            // A new folder per run, so no earlier export file is read.
            string dir = Path.Combine(Path.GetTempPath(), "InAdmin.Tests." + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);

            string text = Export(adm, 1, Path.Combine(dir, "tree.txt"));
            // Text export: segments begin with +, rights lines with - and the right, each level
            // indented four more spaces; users appear as name,first name.
            Assert.Contains("+ All (10)\n", text);
            Assert.Contains("    - admin:     Admins", text);
            Assert.Contains("    - admin:     Adler,Anna", text);
            Assert.Contains("    + Motors (4)\n        - read:      Engineers", text);
            Assert.Contains("        - view:      Meier,Berta", text);

            string csv = Export(adm, 2, Path.Combine(dir, "rights.csv"));
            // CSV: every field quoted and followed by a comma, the segment as a path joined with "
            // / ", the user field ending in a space.
            Assert.StartsWith("\"Segment\",\"Group\",\"User\",\"Permission\",\n", csv);
            Assert.Contains("\"All (10)\",\"Admins\",\"Adler,Anna \",\"admin\",\n", csv);
            Assert.Contains("\"All / Motors (4)\",\"Engineers\",\"Meier,Berta \",\"read\",\n", csv);
            Directory.Delete(dir, true);
        }

        [Fact]
        public void ExportDialogWithAMaxViewerThatIsNoNumberChangesNoSetting()
        {
            // Read first, to show the rejected accept leaves it as it was.
            string file = (string)Static("Export", "fileName").GetValue(null);
            bool ok = fx.Ui(() =>
            {
                frmExport dlg = new frmExport();
                Get<TextBox>(dlg, "txtFileName").Text = Path.Combine(Path.GetTempPath(), "InAdmin.Tests.none.txt");
                Get<TextBox>(dlg, "txtMaxViewer").Text = "";
                // The dialog is never shown, so the watcher, which skips hidden forms, leaves it
                // alone; cmdAccept_Click is called directly with the max viewer field empty.
                dlg.GetType().GetMethod("cmdAccept_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(dlg, new object[] { null, EventArgs.Empty });
                return dlg.DialogResult == DialogResult.OK;
            });
            Assert.False(ok);
            Assert.Equal(file, Static("Export", "fileName").GetValue(null));
        }

        /// <summary>
        /// The tree's "Text export" on the selected segment, with frmExport preset to the given
        /// kind and file and accepted.
        /// </summary>
        private string Export(frmSgtAdmin adm, short expType, string file)
        {
            // Preset kind and file, so the dialog opens with them and the fixture's watcher
            // accepts it unchanged.
            Static("Export", "expType").SetValue(null, expType);
            Static("Export", "fileName").SetValue(null, file);
            fx.Ui(() => Get<ToolStripMenuItem>(adm, "textExportToolStripMenuItem").PerformClick());
            // The click runs the modal dialog until the watcher accepts it; the file is then read
            // with the system's default encoding.
            return File.ReadAllText(file, System.Text.Encoding.Default);
        }
    }
}
