/*
 * Models segments as a tree through the par parent link, kept in the static allSegments registry,
 * with one Permission per group in the permissions dictionary. Children are found by scanning the
 * registry. FillTreeView builds a TreeView from the static topSgt down, with children sorted by
 * formatted text. The group and person queries scan Permission.allPermissions for entries on this
 * segment and load inherited values first. They match a level exactly, or at or above it in
 * GetAllAuthorizedGroups.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;


namespace InAdmin
{
    class Segment : IComparable
    {
        public static ArrayList allSegments;	


        public long id;
        public Segment par;
        public String name;
        public String dsc;
        public String cmt;
        /// <summary>
        /// Shown by the default format and compared with Export.maxSugView during text export.
        /// </summary>
        public long famCnt;
        /// <summary>
        /// Root for FillTreeView, read through getTopSgt.
        /// </summary>
        public static Segment topSgt;

        public Dictionary<Group, Permission> permissions;


        public Rectangle meBounds;
        public Rectangle meTextBounds;
        public Rectangle meIconBounds;
        public TreeNode nde;

        public static String format;

        public static void Clear()
        {
            // Same pattern as the other Clear methods: destroy the first segment, recurse, then
            // break.
            foreach(Segment s in allSegments)
            {
                s.Destroy();
                Segment.Clear();
                break;
            }
        }

        static Segment()
        {
            Segment.format = "%SGTNAME% (%FAMCNT%)";

            allSegments = new ArrayList();
        }

        public Segment()
        {
            allSegments.Add(this);

            permissions = new Dictionary<Group, Permission>();
        }

        /// <summary>
        /// An unknown id yields a registered segment carrying only that id, with no parent and a
        /// null name.
        /// </summary>
        public static Segment GetSegmentById(long sgtId)
        {
            foreach(Segment esgt in allSegments)
            {
                if(esgt.id == sgtId)
                {
                    return esgt;
                }
            }

            // Create Unknown segment
            Segment sgt = new Segment();
            sgt.id = sgtId;

            return sgt;
        }

        /// <summary>
        /// BeginUpdate and EndUpdate bracket the rebuild to hold off redrawing, and EndUpdate also
        /// runs on the early return when there is no root.
        /// </summary>
        public static void FillTreeView(TreeView treeCtrl)
        {
            treeCtrl.BeginUpdate();
            treeCtrl.Nodes.Clear();

            Segment topSgt = getTopSgt();
            if(topSgt == null)
            {
                treeCtrl.EndUpdate();
                return;
            }

            TreeNode topNde = AddSegmentToTreeView(topSgt, null, treeCtrl);
            topNde.Expand();

            treeCtrl.SelectedNode = topNde;

            treeCtrl.EndUpdate();
        }

        /// <summary>
        /// Each node is keyed by the segment id as text and shows ToString; children are added
        /// recursively in sorted order.
        /// </summary>
        public static TreeNode AddSegmentToTreeView(
            Segment sgt, TreeNode parNde, TreeView treeCtrl)
        {
            if(sgt == null)
                return null;

            TreeNode curNde;
            if(parNde == null)
                curNde = treeCtrl.Nodes.Add(sgt.id.ToString(), sgt.ToString());
            else
                curNde = parNde.Nodes.Add(sgt.id.ToString(), sgt.ToString());

            ArrayList childSgts = sgt.GetChildSgt();
            childSgts.Sort();
            foreach(Segment childSgt in childSgts)
                AddSegmentToTreeView(childSgt, curNde, treeCtrl);

            return curNde;
        }

        public static Segment getTopSgt()
        {
            return topSgt;
        }

        /// <summary>
        /// Exact level match, with inherited values loaded for every record, not just this
        /// segment's. With inherit, a group with direct 8 and inherited 4 appears in both the 8
        /// list and the 4 list, while Permission.IsWrite uses only the higher value.
        /// </summary>
        public ArrayList GetAuthorizedGroups(long authLvl, bool inherit)
        {
            ArrayList authorizedGrps = new ArrayList();

            foreach(Permission permis in Permission.allPermissions)
            {
                permis.LoadInheritedPermissions();

                if(permis.perm == authLvl || 
                    ( inherit && (permis.inheritedPerm == authLvl) ) )
                {
                    if(permis.sgt == this)
                    {
                        authorizedGrps.Add(permis.grp);
                    }
                }
            }

            return authorizedGrps;
        }

        /// <summary>
        /// At-or-above match, so level 2 also returns groups at 4 and 8.
        /// </summary>
        public ArrayList GetAllAuthorizedGroups(long authLvl, bool inherit)
        {
            ArrayList authorizedGrps = new ArrayList();

            foreach(Permission permis in Permission.allPermissions)
            {
                permis.LoadInheritedPermissions();

                if(permis.perm >= authLvl || 
                    ( inherit && (permis.inheritedPerm >= authLvl) ) )
                {
                    if(permis.sgt == this)
                    {
                        authorizedGrps.Add(permis.grp);
                    }
                }
            }

            return authorizedGrps;
        }

        /// <summary>
        /// Uses Permission.IsViewer, so with inherit a view value on any ancestor for the group
        /// counts.
        /// </summary>
        public ArrayList GetViewerGroups(bool inherit)
        {
            ArrayList viewerGrps = new ArrayList();

            foreach(Permission permis in Permission.allPermissions)
            {
                if(permis.IsViewer(inherit)
                    && permis.sgt == this)
                {
                    viewerGrps.Add(permis.grp);
                }
            }

            return viewerGrps;
        }

        /// <summary>
        /// Same exact-level rule as GetAuthorizedGroups, flattened to members; a person in several
        /// matching groups appears once per group.
        /// </summary>
        public ArrayList GetAuthorizedPersons(long authLvl, bool inherit)
        {
            ArrayList persons = new ArrayList();

            foreach(Permission permis in Permission.allPermissions)
            {
                permis.LoadInheritedPermissions();

                if(permis.perm == authLvl || 
                    ( inherit && (permis.inheritedPerm == authLvl) ) )
                {
                    if(permis.sgt == this)
                    {
                        ArrayList grpMem = permis.grp.GetMember();
                        foreach(Person pers in grpMem)
                            persons.Add(pers);
                    }
                }
            }

            return persons;
        }

        public ArrayList GetViewerPersons(bool inherit)
        {
            ArrayList persons = new ArrayList();

            foreach(Permission permis in Permission.allPermissions)
            {
                if(permis.IsViewer(inherit)
                    && permis.sgt == this)
                {
                    ArrayList grpMem = permis.grp.GetMember();
                    foreach(Person pers in grpMem)
                        persons.Add(pers);
                }
            }

            return persons;
        }

        /// <summary>
        /// Scans the whole registry on each call, so cost grows with the number of segments.
        /// </summary>
        public ArrayList GetChildSgt()
        {
            ArrayList childSgts = new ArrayList();

            foreach(Segment sgt in allSegments)
                if(sgt.par != null && sgt.par == this)
                    childSgts.Add(sgt);

            return childSgts;
        }



        /// <summary>
        /// Only this segment leaves the registry; its children keep par pointing here.
        /// </summary>
        public void Destroy()
        {			
            permissions = null;
            par = null;
            name = null;
            dsc = null;
            cmt = null;
            nde = null;
            meBounds = new Rectangle();
            meIconBounds = new Rectangle();
            meTextBounds = new Rectangle();

            allSegments.Remove(this);
        }

        public override String ToString()
        {
            return ToString(Segment.format);
        }

        public String ToString(String format)
        {
            String toStr = format;
            toStr = toStr.Replace("%SGTNAME%", name);
            toStr = toStr.Replace("%FAMCNT%", famCnt.ToString());

            return toStr;
        }

        /// <summary>
        /// Ordering compares formatted text with famCnt included, so "A (10)" sorts before "A (9)";
        /// any argument that is not a Segment compares as equal.
        /// </summary>
        public int CompareTo(object sgt)
        {
            if(sgt is Segment)
                return this.ToString().CompareTo(sgt.ToString());
            
            return 0;
        }
    }
}
