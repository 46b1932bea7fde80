/*
 * Builds request documents with MyXml and sends them to the server by numeric process code through
 * iConnect. Segment changes go instead through a fresh SipServerComm.ExtendedInterface initialised
 * with the current user's id. Most requests open with an "info" table carrying User.ID and often
 * User.PW, which read Program.loginUsr, so a user must be logged in first. Parameters follow in a
 * second table. Results are reported in mixed ways: some methods return the server's bool, some
 * only show a message box, and SetGrpNme returns a numeric code.
 */
using System;
using System.Net.Sockets;
using System.Collections;

namespace InAdmin
{
    class SvrComm
    {
        /// <summary>
        /// GetInfo maps these to process codes: tree sends 50 and pms sends 61.
        /// </summary>
        public enum RequestType
        {
            tree = 1,
            pms =2
        };

        public static string GetInfo(RequestType rType)
        {
            // Any other enum value leaves the code at 0, and the request is still sent with it.
            int procNo = 0;
            if (rType == RequestType.tree)
                procNo = 50;
            else if (rType == RequestType.pms)
                procNo = 61;

            return GetXmlString(procNo);
        }
        //===========================================================================
        //  Send XML string to server with process code ProcN
        //===========================================================================

        private static string GetXmlString(long procNo)
        {
            // Holds the server reply on success. On failure it holds the error text from iConnect,
            // which is returned as well, so the result string alone does not show whether the call
            // succeeded.
            string rVal = "";
            try
            {
                MyXml iXml = new MyXml();
                string iXmlStr = "";
                long RetUsrId = 0;
                //---------- Create XML ----------
                iXml.AddTable("info");
                // The columns must be declared before AddNew, because AddNew clones the template
                // that these attributes go into.
                iXml.AddAttribute("usrid");
                iXml.AddAttribute("pw");
                iXml.AddNew();
                // With no logged-in user this throws. The catch below then returns "" without a
                // message box.
                iXml.SetValue("usrid", User.ID.ToString());
                iXml.SetValue("pw", User.PW);
                iXmlStr = iXml.GetSource();
                //---------- Excute process ----------
                if (!iConnect.ExcSvrProcess(procNo, iXmlStr, out rVal, out RetUsrId, false))
                {
                    //--- fetch error message ---
                    MsgBox.Show("Error", "Server error:\nid: " + RetUsrId.ToString() + ";\nmessage: " + rVal + ";");
                }

            }
            catch 
            {
                rVal = "";
            } 
            return rVal;
        }

        //--- request information about the user ---
        public static bool GetUsrInfo(string usrNme, string usrPw, out string outXml)
        {
            // Runs before a user exists. It uses the typed name and password instead of User, and
            // it passes firstReq as true. The other columns get fixed values. It has no exception
            // handler of its own, but iConnect already catches server exceptions.
            MyXml iXml = new MyXml();
            string iXmlStr = "";
            //--- Get user information ---
            iXml.AddTable("info");
            iXml.AddAttribute("usrnme");
            iXml.AddAttribute("pw");
            iXml.AddAttribute("licval");
            iXml.AddAttribute("licvalid");
            iXml.AddAttribute("lumi");
            iXml.AddAttribute("lsmi");
            iXml.AddAttribute("inavvsn");
            iXml.AddNew();
            iXml.SetValue("usrnme", usrNme);
            iXml.SetValue("pw", usrPw);
            iXml.SetValue("licval", "0");
            iXml.SetValue("licvalid", "18991230");
            iXml.SetValue("lumi", "0");
            iXml.SetValue("lsmi", "0");
            iXml.SetValue("inavvsn", "500001");
            iXmlStr = iXml.GetSource();
            // outXml receives the reply, or the error text when the call fails.
            return iConnect.ExcSvrProcess(9, iXmlStr, out outXml,true);
        }

        //===========================================================================
        //  Set New Security Group Permissions
        //===========================================================================

        public static void SetSvrGrpPms(long grpId, long sgtId, long pms, long viewer)
        {
            // Reports failures only through a message box. All exceptions are swallowed, so the
            // caller gets no result.
            try
            {
                MyXml iXml = new MyXml();
                string iXmlStr = "", rVal = "";
                long RetUsrId = 0;
                //------------------------------------
                //--- Complete request message 
                //------------------------------------
                iXml.AddTable("info");
                iXml.AddAttribute("usrid");
                iXml.AddAttribute("pw");
                iXml.AddNew();
                iXml.SetValue("usrid", User.ID.ToString());
                iXml.SetValue("pw", User.PW);
                //------------------------------------
                //--- Add parameters 
                //------------------------------------
                iXml.AddTable("value");
                iXml.AddAttribute("grpid");
                iXml.AddAttribute("sgtid");
                iXml.AddAttribute("pms");
                iXml.AddAttribute("viewer");
                iXml.AddNew();
                iXml.SetValue("grpid", grpId.ToString());
                iXml.SetValue("sgtid", sgtId.ToString());
                iXml.SetValue("pms", pms.ToString());
                iXml.SetValue("viewer", viewer.ToString());
                //------------------------------------
                //--- Execute process 
                //------------------------------------
                iXmlStr = iXml.GetSource();
                // Process 66. RetUsrId is only used in the error message.
                if (!iConnect.ExcSvrProcess(66, iXmlStr, out rVal, out RetUsrId, false))
                {
                    //--- fetch error message ---
                    MsgBox.Show("Error", "Server error:\nid: " + RetUsrId.ToString() + ";\nmessage: " + rVal + ";");
                }
            }
            catch
            {
            }
        }

        //===========================================================================
        //  EDIT (rename) EXISTING USER GROUP
        //===========================================================================

        public static bool RenameGroup(long grpId, string newName)
        {
            // The info table here carries only usrid, without pw. Only the bool reaches the
            // caller; the reply text is discarded.
            MyXml iXml = new MyXml();
            //--- Complete request message ---
            iXml.AddTable("info");
            iXml.AddAttribute("usrid");
            iXml.AddNew();
            iXml.SetValue("usrid", User.ID.ToString());
            //--- Add parameters ---
            iXml.AddTable("value");
            iXml.AddAttribute("grpid");
            iXml.AddAttribute("newname");
            iXml.AddNew();
            iXml.SetValue("grpid", grpId.ToString());
            iXml.SetValue("newname", newName);
            //--- Execute process ---
            string iXmlStr = iXml.GetSource(), rVal = "";
            // Process 111.
            return iConnect.ExcSvrProcess(111, iXmlStr, out rVal,false);
        }

        //===========================================================================
        //  EDIT/DELETE USER NAME / LOGON
        //===========================================================================

        public static bool SetUsrNme(ArrayList uLst, bool isDrop)
        {
            // Sends one info row holding the drop flag as the text "true" or "false". It adds one
            // value row per list entry, using each entry's ToString.
            MyXml iXml = new MyXml();
            //--- Complete request message ---
            iXml.AddTable("info");
            iXml.AddAttribute("usrid");
            iXml.AddAttribute("pw");
            iXml.AddAttribute("isdrop");
            iXml.AddNew();
            iXml.SetValue("usrid", User.ID.ToString());
            iXml.SetValue("pw", User.PW);
            if (isDrop)
                iXml.SetValue("isdrop", "true");
            else
                iXml.SetValue("isdrop", "false");
            //--- Add parameters ---
            iXml.AddTable("value");
            iXml.AddAttribute("usrid");
            // An empty list sends a value table with no rows. A null list throws here because this
            // method has no handler.
            for (int i = 0; i < uLst.Count; i++)
            {
                iXml.AddNew();
                iXml.SetValue("usrid", uLst[i].ToString());
            }
            //--- Execute process ---
            string iXmlStr = iXml.GetSource(), rVal = "";
            return iConnect.ExcSvrProcess(67, iXmlStr, out rVal,false);
        }

        //===========================================================================
        //  CHECK IF USER NAME NOT ALREADY EXISTS
        //===========================================================================

        public static bool CheckUser(string usrName, out string resStr)
        {
            // The reply is returned raw in resStr. The caller is left to read it and decide
            // whether the name is taken.
            MyXml iXml = new MyXml();
            //--- Complete request message ---
            iXml.AddTable("info");
            iXml.AddAttribute("usrid");
            iXml.AddAttribute("pw");
            iXml.AddNew();
            iXml.SetValue("usrid", User.ID.ToString());
            iXml.SetValue("pw", User.PW);
            //--- Add parameters ---
            iXml.AddTable("rstusrnme");
            iXml.AddAttribute("usrnme");
            iXml.AddNew();
            iXml.SetValue("usrnme", usrName);
            //--- Execute process ---
            string iXmlStr = iXml.GetSource();
            // Process 20.
            return iConnect.ExcSvrProcess(20, iXmlStr, out resStr,false);
        }

        /// <summary>
        /// Builds the same request as RenameGroup, but sends it as process 110.
        /// </summary>
        public static bool CopyGroup(long grpId, string newName)
        {
            MyXml iXml = new MyXml();
            //--- Complete request message ---
            iXml.AddTable("info");
            iXml.AddAttribute("usrid");
            iXml.AddNew();
            iXml.SetValue("usrid", User.ID.ToString());
            //--- Add parameters ---
            iXml.AddTable("value");
            iXml.AddAttribute("grpid");
            iXml.AddAttribute("newname");
            iXml.AddNew();
            iXml.SetValue("grpid", grpId.ToString());
            iXml.SetValue("newname", newName);
            //--- Execute process ---
            string iXmlStr = iXml.GetSource(), rVal = "";
            return iConnect.ExcSvrProcess(110, iXmlStr, out rVal,false);
        }

        /// <summary>
        /// Returns -1 if the request fails. Otherwise it returns the grpid read from the reply's
        /// "result" table, or 1 when that value cannot be parsed.
        /// </summary>
        public static long SetGrpNme(long grpId, string grpNme, bool isDrop)
        {
            MyXml iXml = new MyXml();
            //--- Complete request message ---
            iXml.AddTable("info");
            iXml.AddAttribute("usrid");
            iXml.AddAttribute("pw");
            iXml.AddAttribute("isdrop");
            iXml.AddNew();
            iXml.SetValue("usrid", User.ID.ToString());
            iXml.SetValue("pw", User.PW);
            if (isDrop)
                iXml.SetValue("isdrop", "true");
            else
                iXml.SetValue("isdrop", "false");

            iXml.AddTable("value");
            iXml.AddAttribute("grpid");
            iXml.AddAttribute("grpterm");
            iXml.AddNew();
            iXml.SetValue("grpid", grpId.ToString());
            iXml.SetValue("grpterm", grpNme);
            //--- Execute process ---
            string iXmlStr = iXml.GetSource(), resStr;
            long rVal;
            // Only a successful reply is parsed. A failed call returns -1 without a message box.
            if (iConnect.ExcSvrProcess(68, iXmlStr, out resStr,false))
            {
                //--- fetch reply ---
                iXml = new MyXml();
                // Any root element name is accepted, because SetSource rebinds the root to the
                // loaded document element.
                iXml.SetSource(resStr);
                // The first child of the result table is taken as the row, whatever its element
                // name.
                iXml.SetTable("result");
                try
                {
                    // For example, a row with grpid="42" gives 42. A missing attribute gives "",
                    // which makes the conversion throw, and 1 is returned. A value above
                    // 2147483647 overflows Int32 and also ends as 1.
                    rVal = Convert.ToInt32(iXml.GetValue("grpid"));
                }
                catch
                {
                    //--- successful ---
                    rVal = 1; 
                }
            }
            else
            {
                //--- server request failed ---
                return -1;
            }
            return rVal;
        }

        //===========================================================================
        //  ADD USERS TO A GROUP 
        //===========================================================================

        public static void SetUsrToGrp(long grpId, ArrayList usrLst, bool dropUsr)
        {
            // Sends grpid and the drop flag in the info row and one value row per user. Failures
            // show a message box, and exceptions are swallowed.
            try
            {
                MyXml iXml = new MyXml();
                string iXmlStr = "", rVal = "";
                long RetUsrId = 0;
                //------------------------------------
                //--- Complete request message 
                //------------------------------------
                iXml.AddTable("info");
                iXml.AddAttribute("usrid");
                iXml.AddAttribute("pw");
                iXml.AddAttribute("grpid");
                iXml.AddAttribute("isdrop");
                iXml.AddNew();
                iXml.SetValue("usrid", User.ID.ToString());
                iXml.SetValue("pw", User.PW);
                iXml.SetValue("grpid", grpId.ToString());
                if (dropUsr)
                    iXml.SetValue("isdrop", "true");
                else
                    iXml.SetValue("isdrop", "false");

                //------------------------------------
                //--- Add parameters 
                //------------------------------------
                iXml.AddTable("value");
                iXml.AddAttribute("usrid");
                // Each list element is sent as its ToString text.
                for (int i = 0; i < usrLst.Count; i++)
                {
                    iXml.AddNew();
                    iXml.SetValue("usrid", usrLst[i].ToString());
                }
                //------------------------------------
                //--- Execute process 
                //------------------------------------
                iXmlStr = iXml.GetSource();
                if (!iConnect.ExcSvrProcess(69, iXmlStr, out rVal, out RetUsrId,false))
                {
                    //--- fetch error message ---
                    MsgBox.Show("Error", "Server error:\nid: " + RetUsrId.ToString() + ";\nmessage: " + rVal + ";");
                }
            }
            catch
            {
            }
        }

        //===========================================================================
        //  EDIT SEGMENT DETAILS 
        //===========================================================================
        public static void SetSegmentName(string name, long ndeId)
        {
            //--- Identify segment ---
            SipServerComm.ExtendedInterface extServer = new SipServerComm.ExtendedInterface();
            // Receives the segment name reply, which this method then discards.
            string sgtNme = "";
            // Reads the locally held segment so that its current comment and description can be
            // sent back unchanged alongside the new name. None of the segment methods catch
            // exceptions, so failures reach the caller.
            Segment reqSegment = Segment.GetSegmentById(ndeId);

            // Null texts become "" before they are passed on.
            if (reqSegment.cmt == null) reqSegment.cmt = "";
            if (reqSegment.dsc == null) reqSegment.dsc = "";

            //--- Execute modification ---
            extServer.Init(User.ID);
            // A new ExtendedInterface is created and initialised with User.ID for each call. The
            // flag and numeric arguments are passed exactly as the server call expects them.
            extServer.SetSegmentDetails(ndeId, false, true, false, false, false, false,
                                        name, reqSegment.cmt, reqSegment.dsc,
                                        0, 0, 0, ref sgtNme);

        }

        //===========================================================================
        //  ADD NEW SEGMENT
        //===========================================================================
        public static void AddNewSegment(string name, long ndeId)
        {
            //--- Identify segment ---
            SipServerComm.ExtendedInterface extServer = new SipServerComm.ExtendedInterface();
            Segment reqSegment = Segment.GetSegmentById(ndeId);
            //--- Execute addition ---
            extServer.Init(User.ID);
            SipServerComm.SipServerSegment sRet = null;
            // The new segment is placed under reqSegment.par.id, the parent of the segment at
            // ndeId, not under ndeId itself. The returned segment in sRet is not used.
            extServer.AddServerSegment(reqSegment.par.id, name, "","", ref sRet, false);
        }
        //================================================================================
        //  DELETE A SEGMENT BY ID
        //================================================================================
        public static void DeleteSegment(long sgtId)
        {
            SipServerComm.ExtendedInterface extServer = new SipServerComm.ExtendedInterface();
            extServer.Init(User.ID);
            // Sends only the id. Any local tree update is left to the caller.
            extServer.DeleteServerSegemnt(sgtId);
        }

        //================================================================================
        //  MOVE A SEGMENT BY ID
        //================================================================================
        public static void MoveSegment(long sgtId, long parId, string txt, string dsc, string cmt)
        {
            SipServerComm.ExtendedInterface extServer = new SipServerComm.ExtendedInterface();
            extServer.Init(User.ID);
            // Passes the new parent id together with the text, description and comment for the
            // moved segment.
            extServer.MoveServerSegment(sgtId, parId, txt, dsc, cmt);
        }
    }
}
