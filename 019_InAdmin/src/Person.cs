/*
 * Keeps persons in two registries. A new person starts with empty strings in unknownPersons and
 * moves to allPersons once AddUnknownToAll finds any of its name or email fields filled.
 * GetPersonById runs that move before searching and creates an unknown placeholder for an id it
 * can't find. Group membership is stored on both sides, in groups here and in the group's member
 * list, and ToString fills a format template from the fields.
 */
using System;
using System.Collections;
using System.Text.RegularExpressions;

namespace InAdmin
{
    class Person
    {
        public static ArrayList allPersons;
        public static ArrayList unknownPersons;


        public long id;
        public String userName;
        public String name;
        public String preNme;
        public String email;
        public ArrayList groups;

        public static String format;

        public static void AddUnknownToAll()
        {
            // Walking backwards keeps the indices of entries not yet visited valid while entries
            // are removed.
            for(int i = unknownPersons.Count-1; i >= 0; i--)
            {
                Person unknown = (Person)unknownPersons[i];

                if(unknown.IsUnknown() == false)
                {
                    allPersons.Add(unknown);
                    unknownPersons.Remove(unknown);
                }
            }
        }

        static Person()
        {
            allPersons = new ArrayList();
            unknownPersons = new ArrayList();

            // Default text is name, a comma, preNme, then a trailing space.
            format = "%NNAME%,%SNAME% ";
        }

        public Person()
        {
            email = "";
            name = "";
            preNme = "";
            userName = "";
            unknownPersons.Add(this);

            groups = new ArrayList();
        }

        // To test arg
        public Person(bool test)
        {
            groups = new ArrayList();
        }

        /// <summary>
        /// Each loop destroys one person, recurses, and breaks before the changed list is
        /// enumerated further.
        /// </summary>
        public static void Clear()
        {            
            foreach(Person p in allPersons)
            {
                p.Destroy();
                Person.Clear();
                break;
            }
            
            foreach(Person p in unknownPersons)
            {
                p.Destroy();
                Person.Clear();
                break;
            }
        }

        public static Person GetPersonById(long persId)
        {
            // Moving filled persons first means a person completed since the last lookup is found
            // in allPersons.
            Person.AddUnknownToAll();

            foreach(Person eperson in allPersons)
                if(eperson.id == persId)
                    return eperson;

            foreach(Person eperson in unknownPersons)
                if(eperson.id == persId)
                    return eperson;

            // Not found => create an empty Person (to be filled with a DLIP_REQ_PERS)
            Person pers = new Person();
            pers.id = persId;
            return pers;
        }

        public void AddToGroup(Group grp)
        {
            // Update the this Person object
            this.groups.Add(grp);

            // Update the Group object
            grp.member.Add(this);
        }

        public void RemoveFromGroup(Group grp)
        {
            // Update the this Person object
            this.groups.Remove(grp);

            // Update the Group object
            grp.member.Remove(this);
        }

        public bool IsMemberOf(Group grp)
        {
            return groups.Contains(grp);
        }

        public override String ToString()
        {
            return ToString(Person.format);
        }


        /// <summary>
        /// Unknown means all four text fields are null or empty; the id alone does not count.
        /// </summary>
        public bool IsUnknown()
        {
            if(userName != null && userName.Length > 0)
                return false;
            if(email != null && email.Length > 0)
                return false;
            if(name != null && name.Length > 0)
                return false;
            if(preNme != null && preNme.Length > 0)
                return false;

            return true;
        }

        public String ToString(String format)
        {
            String toStr = format;
            toStr = toStr.Replace("%ID%", id.ToString());
            // %NAME% takes the userName, %NNAME% the name and %SNAME% the preNme.
            toStr = toStr.Replace("%NAME%", userName);
            toStr = toStr.Replace("%NNAME%", name);
            toStr = toStr.Replace("%SNAME%", preNme);
            toStr = toStr.Replace("%EMAIL%", email);

            // The split is at the first "@", with the text before it used for %MAILNAME% and the
            // text after it for %MAILDOMAIN%; without an "@", both become the userName in
            // brackets.
            if(email.Contains("@"))
            {
                toStr = toStr.Replace("%MAILNAME%", 
                    email.Substring(0, email.IndexOf("@")));
                toStr = toStr.Replace("%MAILDOMAIN%", 
                    email.Substring(email.IndexOf("@")+1));
            }
            else
            {
                toStr = toStr.Replace("%MAILNAME%",  "["+userName+"]");
                toStr = toStr.Replace("%MAILDOMAIN%",  "["+userName+"]");
            }

            return toStr;
        }



        public void Destroy()
        {
            // Always takes index 0 because RemoveFromGroup shrinks groups; ownership of those
            // groups is cleared as well.
            while(groups.Count > 0)
            {
                Group grp = (Group) groups[0];

                if(grp.owner == this)
                    grp.owner = null;

                RemoveFromGroup(grp);
            }

            groups = null;

            if(allPersons.Contains(this))
                allPersons.Remove(this);

            if(unknownPersons.Contains(this))
                unknownPersons.Remove(this);
        }		
    }
}
