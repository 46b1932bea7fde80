namespace WordExport
{
    /// <summary>
    /// Order numbers of the server processes that requests sent through ServerRequestManager
    /// are handed to.
    /// </summary>
    public static class SipConstants
    {
        public static class enServerOrder
        {
            /// <summary>
            /// The comment status list (ServerDocComment.GetCmtStatListXML), answered by the
            /// document comment process.
            /// </summary>
            public const long REQ_CMTSTAT_LIST = (long)SipServerComm.ServerObject.Type.InDocComment;
        }
    }
}
