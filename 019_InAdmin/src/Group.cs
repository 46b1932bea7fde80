/*
 * Keeps a registry of groups and renders them as text. Every group made with the parameterless
 * constructor joins the static allGroups list, which GetGroupById searches and Destroy removes
 * from, and ToString fills a format template from the group's id, name, owner and members.
 */
using System;
using System.Collections;

namespace InAdmin
{
    class Group
    {
        public static ArrayList allGroups;

        public long id;
        public String grpNme;
        public Person owner;
        public ArrayList member;

        public static String format;

        static Group()
        {
            allGroups = new ArrayList();
            
            format = "%NAME%";
        }

        /// <summary>
        /// Linear search by id; an unknown id yields a new group named "unknown group", which the
        /// constructor registers, so a second lookup of that id returns the same group.
        /// </summary>
        public static Group GetGroupById(long grpId)
        {
            foreach(Group egr in allGroups)
            {
                if(egr.id == grpId)
                    return egr;
            }

            Group newGrp = new Group();
            newGrp.id = grpId;
            newGrp.grpNme = "unknown group";

            return newGrp;
        }

        
        public static void Clear()
        {            
            // Destroy changes allGroups, so the loop handles only the first group, recurses, and
            // breaks before the enumerator moves on; recursion depth equals the group count.
            foreach(Group gp in allGroups)
            {
                gp.Destroy();
                Group.Clear();
                break;
            }
        }

        public Group()
        {
            allGroups.Add(this);
            member = new ArrayList();
        }


        // To test arg
        public Group(bool test)
        {
            member = new ArrayList();
        }


        public ArrayList GetMember()
        {
            return member;
        }

        /// <summary>
        /// Updates both sides of the membership without checking for an existing entry.
        /// </summary>
        public void AddMember(Person newMember)
        {
            newMember.groups.Add(this);
            member.Add(newMember);
        }

        /// <summary>
        /// Member lists and the members' own groups lists are left unchanged.
        /// </summary>
        public void Destroy()
        {
            owner = null;
            grpNme = "";

            allGroups.Remove(this);
        }

        public override String ToString()
        {
            return ToString(Group.format);
        }

        public String ToString(String format)
        {
            String toStr = format;
            toStr = toStr.Replace("%ID%", id.ToString());
            toStr = toStr.Replace("%NAME%", grpNme);

            // String that indicates wether the owner is unknown or not
            if(owner == null || owner.IsUnknown())
                toStr = toStr.Replace("%OWNER%", "(owner is unknown)");
            else
                toStr = toStr.Replace("%OWNER%", owner.ToString());

            // The member text starts with a space, and each person is followed by one.
            if (toStr.Contains("%MEMBER%"))
            {
                ArrayList prsn = GetMember();
                String memberTxt = " ";
                foreach(Person prs in prsn)
                    memberTxt += prs.ToString()+" ";
                toStr = toStr.Replace("%MEMBER%", memberTxt);
            }

            if (toStr.Contains("%MEMBERCNT%"))
            {
                ArrayList prsn = GetMember();
                toStr = toStr.Replace("%MEMBERCNT%", prsn.Count.ToString());
            }

            return toStr;
        }
    }
}
