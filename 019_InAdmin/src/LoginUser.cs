namespace InAdmin
{
    /// <summary>
    /// The logged-in user as frmLogin fills it from the login reply; User reads and writes it.
    /// </summary>
    class LoginUser
    {
        public string usrNme;
        public string usrPw;
        public int usrId;
        public bool superAdm;
    }
}
