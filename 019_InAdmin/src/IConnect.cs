/*
 * Sends every numbered server process request through one shared server object that is created on
 * first use. The short overload discards the returned id. The long one turns any exception into a
 * false result, a message box and an "error occured: " text in resStr.
 */
using System;
namespace InAdmin
{
	class iConnect
	{
		private static SipServerComm.SimpleInterface mServer;
		public static bool ExcSvrProcess(int procNo, string iXmlStr, out string resStr, bool firstReq)
		{
			long RetUsrId;
			return ExcSvrProcess(procNo, iXmlStr, out resStr, out RetUsrId, firstReq);
		}
		public static bool ExcSvrProcess(long procNo, string iXmlStr, out string resStr, out long iRet, bool firstReq)
		{
			bool rVal = false;
			iRet = 0;
			resStr = "";
			try
			{
				rVal = Server.ExecuteProcessINav(procNo, iXmlStr, ref resStr, ref iRet, false, firstReq);
			}
			catch (Exception ex)
			{
				MsgBox.Show("Server Excecute failed", ex.Message);
				resStr = "error occured: " + ex.Message;
				rVal =false;
			}
			return rVal;
		}
		public static SipServerComm.SimpleInterface Server
		{
			get
			{
				// The object is built on the first access and then reused by every later request.
				if (mServer == null)
					mServer = new SipServerComm.SimpleInterface();
				return mServer;
			}
		}
	}
}
