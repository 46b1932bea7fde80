/*
 * Exposes the logged-in user's name, password, id and superAdm flag as static properties. Each one
 * reads or writes the same fields on Program.loginUsr. That object must therefore be assigned
 * before any property is used, or the access throws a NullReferenceException.
 */
namespace InAdmin
{
	class User
	{
        public static string Name
        {
            get
            {
                return Program.loginUsr.usrNme;
            }
            set 
            {
                Program.loginUsr.usrNme = value;
            }
        }

        public static string PW
        {
            get
            {
                return Program.loginUsr.usrPw;
            }
            set
            {
                Program.loginUsr.usrPw = value;
            }
        }

        public static int ID
        {
            get
            {
                return Program.loginUsr.usrId;
            }
            set
            {
                Program.loginUsr.usrId = value;
            }
        }

        public static bool superAdm
        {
            get
            {
                return Program.loginUsr.superAdm;
            }
            set
            {
                Program.loginUsr.superAdm = value;
            }
        }

        /// <summary>
        /// Unlike the properties above, this is stored here and not in Program.loginUsr.
        /// </summary>
        public static Person usr;
    }
}
