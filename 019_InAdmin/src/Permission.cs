/*
 * Holds one permission record per segment and group, registered in allPermissions. perm is a
 * direct level and viewer a direct view value, while LoadInheritedPermissions caches the highest
 * of each stored for the same group on ancestor segments. The Is predicates combine direct and
 * inherited values. GetPermName reports the first match in the order admin, write, assign, read,
 * view.
 */
using System;
using System.Collections;

namespace InAdmin
{
    class Permission
    {
        public static ArrayList allPermissions;

        public Segment sgt;
        public Group grp;
        /// <summary>
        /// Levels as the predicates read them: 8 passes IsAdmin, 4 IsWrite, 2 IsAssign, 1 IsRead,
        /// and 0 counts toward IsDeny.
        /// </summary>
        public long perm;
        public long inheritedPerm;
        public long viewer;
        public long inheritedViewer;
        /// <summary>
        /// Set on first load; only ReLoadInheritedPermissions clears it, so changes on ancestors
        /// need that call.
        /// </summary>
        private bool inheritedPmsLoaded = false;

        static Permission()
        {
            allPermissions = new ArrayList();
        }

        public Permission()
        {
            allPermissions.Add(this);
        }

        public static void Clear()
        {
            // Same pattern as Group.Clear: destroy the first record, recurse, and break before the
            // changed list is enumerated further.
            foreach(Permission per in allPermissions)
            {
                per.Destroy();
                Permission.Clear();
                break;
            }
        }

        /// <summary>
        /// A new record is registered and linked to its segment and group, either of which may be a
        /// newly created placeholder; it is not added to the segment's permissions dictionary here.
        /// </summary>
        public static Permission GetPermissionBySegAndGrp(long sgtId, long grpId)
        {
            foreach(Permission eper in allPermissions)
            {
                if((eper.sgt.id == sgtId) && (eper.grp.id == grpId))
                    return eper;
            }

            Permission per = new Permission();
            per.sgt = Segment.GetSegmentById(sgtId);
            per.grp = Group.GetGroupById(grpId);

            return per;
        }

        public static ArrayList GetPermissionsByGrp(long grpId)
        {
            ArrayList groupPermissions = new ArrayList();

            foreach(Permission eper in allPermissions)
                if(eper.grp.id == grpId)
                    groupPermissions.Add(eper);

            return groupPermissions;
        }
        ///////////////////////////////////////////////////////////////////////


        public bool IsAdmin(bool inherit)
        {
            // With inherit, true only when the larger of perm and inheritedPerm is 8; perm 8 with
            // inheritedPerm 0 qualifies, and so does perm 4 with inheritedPerm 8.
            if(inherit == true)
            {
                LoadInheritedPermissions();

                if(perm == 8 
                    && perm >= inheritedPerm)
                    return true;

                if(inheritedPerm == 8 
                    && inheritedPerm >= perm)
                    return true;

                return false;
            }

            return perm == 8;
        }


        /// <summary>
        /// Same larger-value rule at 4: perm 4 with inheritedPerm 8 gives false, since the
        /// inherited admin level is higher.
        /// </summary>
        public bool IsWrite(bool inherit)
        {
            if(inherit == true)
            {
                LoadInheritedPermissions();

                if(perm == 4
                    && perm >= inheritedPerm)
                    return true;

                if(inheritedPerm == 4
                    && inheritedPerm >= perm)
                    return true;

                return false;
            }

            return perm == 4;
        }


        public bool IsAssign(bool inherit)
        {
            if(inherit)
            {
                LoadInheritedPermissions();

                if(perm == 2
                    && perm >= inheritedPerm)
                    return true;

                if(inheritedPerm == 2
                    && inheritedPerm >= perm)
                    return true;

                return false;
            }

            return perm == 2;
        }


        public bool IsRead(bool inherit)
        {
            if(inherit)
            {
                LoadInheritedPermissions();

                if(perm == 1
                    && perm >= inheritedPerm)
                    return true;

                if(inheritedPerm == 1
                    && inheritedPerm >= perm)
                    return true;

                return false;
            }

            return perm == 1;
        }


        public bool IsViewer(bool inherit)
        {
            if(inherit)
            {
                LoadInheritedPermissions();

                // Either a direct or an inherited view value above zero is enough.
                if(viewer > 0
                    || inheritedViewer > 0)
                    return true;

                return false;
            }

            return viewer > 0;
        }


        /// <summary>
        /// With inherit, all four values must be zero; without it only perm is checked and viewer
        /// is ignored.
        /// </summary>
        public bool IsDeny(bool inherit)
        {
            if(inherit)
            {
                LoadInheritedPermissions();

                if(perm == 0
                    && inheritedPerm == 0
                    && viewer == 0
                    && inheritedViewer == 0)
                    return true;

                return false;
            }

            return perm == 0;
        }


        public void ReLoadInheritedPermissions()
        {
            inheritedPmsLoaded = false;

            LoadInheritedPermissions();
        }

        /// <summary>
        /// Walks every ancestor up to the root, excluding sgt itself, and keeps the highest perm
        /// and viewer stored for grp; an ancestor with no entry for grp adds nothing.
        /// </summary>
        public void LoadInheritedPermissions()
        {
            if(inheritedPmsLoaded == true)
                return;

            inheritedPmsLoaded = true;

            inheritedPerm = 0;
            inheritedViewer = 0;

            Segment parentSgt = sgt;
            while(parentSgt.par != null)
            {
                parentSgt = parentSgt.par;

                if(parentSgt.permissions.ContainsKey(grp)
                    && parentSgt.permissions[grp].perm > inheritedPerm)
                    inheritedPerm = parentSgt.permissions[grp].perm;

                if(parentSgt.permissions.ContainsKey(grp)
                    && parentSgt.permissions[grp].viewer > inheritedViewer)
                    inheritedViewer = parentSgt.permissions[grp].viewer;
            }
        }

        /// <summary>
        /// With inherit, the larger-value rule lets at most one of the four level checks pass, and
        /// the view check comes last.
        /// </summary>
        public String GetPermName(bool inherit)
        {
            if(this.IsAdmin(inherit))
                return "admin";
            if(this.IsWrite(inherit))
                return "write";
            if(this.IsAssign(inherit))
                return "assign";
            if(this.IsRead(inherit))
                return "read";
            if(this.IsViewer(inherit))
                return "view";

            return "none";
        }

        
        /// <summary>
        /// Only the registry entry is removed; a segment dictionary that refers to this record
        /// keeps its entry.
        /// </summary>
        public void Destroy()
        {
            sgt = null;
            grp = null;
            allPermissions.Remove(this);
        }
    }
}
