/*
 * Writes the permissions of a segment subtree, or all group memberships, to a file, then tries to
 * open that file. exportSgt reads the static option fields after the frmExport dialog closes with
 * OK, opens the shared stream fs, and picks a format by expType. A value of 1 gives an indented
 * text tree, 2 gives CSV rows per segment, group, user and permission, and 3 or more gives
 * group-member CSV rows. For the first two, RecursiveTextExport walks the tree depth first and
 * passes each segment's group lists to WriteSegmentToFile. Its helpers all write through
 * writeTextToFile, so fs must be open before the walk starts.
 */
using System;
using System.IO;
using System.Collections;
using System.Diagnostics;
using System.Windows.Forms;

namespace InAdmin
{
    class Export
    {
        /// <summary>
        /// Selects the output format; a value below 3 other than 1 or 2 creates the file but writes
        /// no segment lines.
        /// </summary>
        public static short expType;

        /// <summary>
        /// Each export flag decides whether that permission kind is collected per segment; a kind
        /// left off yields a null list, which the writers skip.
        /// </summary>
        public static bool exportAdmin;
        public static bool exportWrite;
        public static bool exportAssign;
        public static bool exportRead;
        public static bool exportView;
        /// <summary>
        /// Threshold on a segment's famCnt: in the text format, the view line of a segment above it
        /// starts with "!" instead of "-".
        /// </summary>
        public static long maxSugView;
        
        /// <summary>
        /// When set, a group also counts for a kind through a matching level inherited from an
        /// ancestor segment.
        /// </summary>
        public static bool inheritAdmin;
        public static bool inheritWrite;
        public static bool inheritAssign;
        public static bool inheritRead;
        public static bool inheritView;

        /// <summary>
        /// Choose whether output lists group names, member persons, or both.
        /// </summary>
        public static bool showGrp;
        public static bool showUsr;

        /// <summary>
        /// Separator and quote strings placed around every CSV field, with a separator written even
        /// after the last field of a row.
        /// </summary>
        public static String expCsvSep;
        public static String expCsvQuot;

        /// <summary>
        /// Path used both for the output stream and for opening the file afterwards; no default is
        /// set here.
        /// </summary>
        public static String fileName;

        static Export()
        {
            expType = 1;

            exportAdmin = true;
            exportWrite = true;
            exportAssign = true;
            exportRead = true;
            exportView = true;
            maxSugView = 2000;

            inheritAdmin = false;
            inheritWrite = false;
            inheritAssign = false;
            inheritRead = false;
            inheritView = false;

            showGrp = true;
            showUsr = true;

            expCsvSep = ",";
            expCsvQuot = "\"";
        }


        /// <summary>
        /// Stream shared by every writer for the duration of one export.
        /// </summary>
        private static FileStream fs;

        /// <summary>
        /// Root of the current export; writeGrpsToCsv starts each tree path at this segment.
        /// </summary>
        private static Segment topSgt;

        public static void exportSgt(Segment sgt)
        {
            Export.topSgt = sgt;

            frmExport frmExp = new frmExport();
            frmExp.ShowDialog();

            if(frmExp.DialogResult == DialogResult.OK)
            {
                try
                {
                    // FileMode.Create replaces any existing file at the path.
                    fs = new FileStream(fileName, 
                        FileMode.Create, FileAccess.Write);
                
                    if(expType < 3)
                    {
                        // An inherit option stays on only while its kind is exported; these
                        // changes persist in the static fields for later exports.
                        inheritAdmin &= exportAdmin;
                        inheritWrite &= exportWrite;
                        inheritAssign &= exportAssign;
                        inheritRead &= exportRead;
                        inheritView &= exportView;
                        // If users are hidden, groups are forced on, so with both options off the
                        // output still lists group names.
                        showGrp |= !showUsr;
		
                        // The header columns follow the same showGrp and showUsr choices that
                        // writeGrpsToCsv uses for each row.
                        if(expType == 2)
                        {
                            writeTextToFile(expCsvQuot+"Segment"+expCsvQuot+expCsvSep);
                            if(showGrp)
                                writeTextToFile(expCsvQuot+"Group"+expCsvQuot+expCsvSep);
                            if(showUsr)
                                writeTextToFile(expCsvQuot+"User"+expCsvQuot+expCsvSep);
                            writeTextToFile(
                                expCsvQuot+"Permission"+expCsvQuot+expCsvSep+"\n");
                        }
			
                        RecursiveTextExport(sgt, 0);
                    }
                    else
                    {
                        // This format ignores sgt and covers every group in Group.allGroups, one
                        // row per member that IsUnknown does not flag.
                        writeTextToFile(expCsvQuot+"Group"+expCsvQuot
                            +expCsvSep+expCsvQuot+"User"+expCsvQuot+"\n");
                        foreach(Group grp in Group.allGroups)
                        {
                            ArrayList grpMem = grp.GetMember();
                            foreach(Person prs in grpMem)
                            {
                                if(!prs.IsUnknown())
                                {
                                    writeTextToFile(expCsvQuot+grp.grpNme
                                        +expCsvQuot+expCsvSep
                                        +expCsvQuot+prs.ToString()
                                        +expCsvQuot+"\n");
                                }
                            }
                        }
                    }

                    // Flush and Close run only when no write threw; after an error the message is
                    // shown and the open attempt below still runs.
                    fs.Flush();
                    fs.Close();
                }
                catch(Exception err)
                {
                    MessageBox.Show("Error while exporting: "+err.Message);
                }
                
                try
                {
                    // Starting a process on the file path hands the file to whatever program is
                    // associated with it; if Start throws, the user is told the saved path
                    // instead.
                    Process process = new Process();
                    process.StartInfo.FileName = fileName;
                    process.Start();
                    process.Dispose();
                }
                catch
                {
                    MessageBox.Show("The file have been saved at "+fileName);
                }
            }
        }


        /// <summary>
        /// Preorder walk: the segment is written before its children, each child one level deeper,
        /// with children sorted by their formatted text through Segment.CompareTo.
        /// </summary>
        private static void RecursiveTextExport(Segment sgt, int level)
        {
            ArrayList adminGrps = null, writeGrps = null, assignGrps = null;
            ArrayList readGrps = null, viewGrps = null;

            // The values 8, 4, 2 and 1 are the perm values that Permission.IsAdmin, IsWrite,
            // IsAssign and IsRead test; GetAuthorizedGroups keeps only exact matches.
            if(exportAdmin)
                adminGrps = sgt.GetAuthorizedGroups(8, inheritAdmin);
            if(exportWrite)
                writeGrps = sgt.GetAuthorizedGroups(4, inheritWrite);
            if(exportAssign)
                assignGrps = sgt.GetAuthorizedGroups(2, inheritAssign);
            if(exportRead)
                readGrps = sgt.GetAuthorizedGroups(1, inheritRead);
            if(exportView)
                viewGrps = sgt.GetViewerGroups(inheritView);

            WriteSegmentToFile(sgt, level, adminGrps, 
                writeGrps, assignGrps, readGrps, viewGrps);

            // Do the same on each child
            ArrayList childSgt = sgt.GetChildSgt();
            childSgt.Sort();
            foreach(Segment sgtchild in childSgt)
                RecursiveTextExport(sgtchild, level+1);
        }

        /// <summary>
        /// Writes a text block for expType 1 and CSV rows for 2; any other value writes nothing.
        /// </summary>
        private static void WriteSegmentToFile(Segment sgt, int level, 
            ArrayList adminGrps, ArrayList writerGrps, ArrayList assignerGrps, 
            ArrayList readerGrps, ArrayList viewerGrps)
        {

            if(expType == 1)
            {
                writeTextToFile(GetSpaceString(level*4) + "+ " + sgt.ToString() + "\n");
                String space = GetSpaceString( (level+1)*4 );
                writeGrpsToFile(adminGrps, "admin", space, false);
                writeGrpsToFile(writerGrps, "write", space, false);
                writeGrpsToFile(assignerGrps, "assign", space, false);
                writeGrpsToFile(readerGrps, "read", space, false);
                // Only the view line can carry the "!" marker, which is set when famCnt exceeds
                // maxSugView.
                writeGrpsToFile(viewerGrps, "view", space, sgt.famCnt > maxSugView);
            }

            if(expType == 2)
            {
                writeGrpsToCsv(sgt, adminGrps, "admin");
                writeGrpsToCsv(sgt, writerGrps, "write");
                writeGrpsToCsv(sgt, assignerGrps, "assign");
                writeGrpsToCsv(sgt, readerGrps, "read");
                writeGrpsToCsv(sgt, viewerGrps, "view");
            }
        }

        /// <summary>
        /// Groups are collected as distinct name strings, while members of all groups go into one
        /// list with repeats, which writePersonsToFile later narrows.
        /// </summary>
        private static void writeGrpsToFile(ArrayList groups, 
            String pmsName, String lvlstr, bool excl)
        {
            if(groups != null && groups.Count > 0)
            {
                ArrayList grpToWrite = new ArrayList();
                ArrayList psnToWrite = new ArrayList();
                foreach(Group gp in groups)
                {
                    if(showGrp)
                    {
                        String grpStr = gp.ToString();
                        if(!grpToWrite.Contains(grpStr))
                            grpToWrite.Add(grpStr);
                    }
                    if(showUsr)
                    {
                        ArrayList persons = gp.GetMember();
                        foreach(Person prs in persons)
                            psnToWrite.Add(prs);
                    }
                }

                if(showGrp)
                {                
                    // The label fills 13 columns after lvlstr: 2 for the marker, then the name, 1
                    // for the colon and 10 minus the name length; "admin" gives 2+5+1+5 = 13,
                    // matching the continuation indent of 13.
                    if(excl == true)
                        writeTextToFile(lvlstr + "! " + pmsName + ":" + 
                            GetSpaceString(10-pmsName.Length));
                    else
                        writeTextToFile(lvlstr + "- " + pmsName + ":" + 
                            GetSpaceString(10-pmsName.Length));
    
                    grpToWrite.Sort();
                    int i = 0;
                    foreach(String grp in grpToWrite)
                    {
                        // Five entries per row: the break comes before entries 6, 11 and so on,
                        // where i is 5, 10, and so on; i > 4 keeps the first entry off a new line.
                        if((i%5 == 0) && (i > 4) )
                            writeTextToFile("\n"+lvlstr+GetSpaceString(13));
                        i++;

                        // Entries are padded to 20 characters plus a space; a name of 20 or more
                        // characters gets no padding because GetSpaceString returns empty for zero
                        // or negative lengths.
                        writeTextToFile(grp + GetSpaceString(20-grp.Length) + " ");
                    }
                    writeTextToFile("\n");
                }
                if(showUsr)
                    writePersonsToFile(psnToWrite, pmsName, lvlstr, excl);
            }
        }

        /// <summary>
        /// Prints the label, then distinct person strings in sorted order, skipping persons that
        /// IsUnknown flags, in the same five-per-row layout as the groups.
        /// </summary>
        private static void writePersonsToFile(ArrayList persons, 
            String pmsName, String lvlstr, bool excl)
        {
            if(persons != null && persons.Count > 0)
            {
                if(excl == true)
                    writeTextToFile(lvlstr + "! " + pmsName + ":" + 
                        GetSpaceString(10-pmsName.Length));
                else
                    writeTextToFile(lvlstr + "- " + pmsName + ":" + 
                        GetSpaceString(10-pmsName.Length));

                ArrayList psnToWrite = new ArrayList();
                foreach(Person psn in persons)
                {
                    if(psn.IsUnknown())
                            continue;

                    String psnStr = psn.ToString();
                    // Duplicates are dropped by formatted text, so a person reached through
                    // several groups is listed once.
                    if(!psnToWrite.Contains(psnStr))
                        psnToWrite.Add(psnStr);
                }
                psnToWrite.Sort();

                int i = 0;
                foreach(String prs in psnToWrite)
                {
                    if((i%5 == 0) && (i > 4) )
                        writeTextToFile("\n"+lvlstr+GetSpaceString(13));
                    i++;

                    writeTextToFile(prs + GetSpaceString(20-prs.Length) + " ");
                }

                writeTextToFile("\n");
            }
        }

        /// <summary>
        /// Writes CSV rows for one permission kind; a null or empty list writes nothing.
        /// </summary>
        private static void writeGrpsToCsv(Segment sgt, ArrayList groups, String pmsName)
        {
            if(groups != null)
            {
                // Builds the path upward, showing ancestors by name only and the segment itself in
                // full format. With top A, child B and grandchild C, the path for C becomes "A / B
                // / C (n)" and stops at A because A is topSgt.
                String treepath = sgt.ToString();
                Segment parentSgt = sgt;
                while(parentSgt.par != null)
                {
                    // The topSgt check comes before moving up, so the path never goes above the
                    // export root; for topSgt itself the path is just its own text.
                    if(parentSgt == topSgt)
                        break;
                    parentSgt = parentSgt.par;
                    treepath = parentSgt.ToString("%SGTNAME%") + " / " + treepath;
                }

                foreach(Group grp in groups)
                {
                    // With users shown, each known member gives a row; a group without known
                    // members gives none.
                    if(showUsr)
                    {
                        ArrayList grpMem = grp.GetMember();
                        foreach(Person prs in grpMem)
                        {
                            if(!prs.IsUnknown())
                            {
                                writeTextToFile(expCsvQuot+treepath+expCsvQuot+expCsvSep);
                                if(showGrp)
                                    writeTextToFile(expCsvQuot+grp.ToString()+expCsvQuot+expCsvSep);
                                writeTextToFile(expCsvQuot+prs.ToString()+expCsvQuot+expCsvSep);
                                writeTextToFile(expCsvQuot+pmsName+expCsvQuot+expCsvSep+"\n");
                            }
                        }
                    }
                    // With users hidden, each group gives one row; repeated groups in the list are
                    // not merged.
                    if(showGrp && !showUsr)
                    {
                        writeTextToFile(expCsvQuot+treepath+expCsvQuot+expCsvSep);
                        writeTextToFile(expCsvQuot+grp.ToString()+expCsvQuot+expCsvSep);
                        writeTextToFile(expCsvQuot+pmsName+expCsvQuot+expCsvSep+"\n");
                    }
                }
            }
        }


        private static void writeTextToFile(String text)
        {
            // Text is encoded with the process default encoding before being written.
            fs.Write(System.Text.Encoding.Default.GetBytes(text), 0, 
                    System.Text.Encoding.Default.GetByteCount(text));
        }

        /// <summary>
        /// Builds len spaces; a zero or negative len gives an empty string.
        /// </summary>
        private static String GetSpaceString(int len)
        {
            String space = "";

            for(int i=0; i<len;i++)
                space += " ";

            return space;
        }
    }
}
