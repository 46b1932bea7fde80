/*
 * Queues XML requests, sends them to the server as one XML document and returns the parsed
 * replies. Init must run first, since AddRequest and GetResponse throw SipNotInitializedException
 * otherwise; Init also sets the shared MeGlob.user, whose Id goes into every request document.
 * AddRequest appends to reqList with an increasing id, CreateXML writes an Info table and a
 * RequestList table in id order, and GetResponse sends that text and turns the reply's
 * ResponseList table into a Collection keyed by each entry's key.
 */
using System;
using System.Collections;
using IxsaLix.Types;
using Microsoft.VisualBasic;
using static IxsaLix.Data.XML;

namespace ServerRequestManager
{
    public class Itf
    {
        private ArrayList reqList;
        private bool initDone;
        private bool requestAdded;
        /// <summary>
        /// Last id handed out; Init does not reset it, so ids keep rising across Init calls.
        /// </summary>
        private Int64 cnt;

        public Itf()
        {
            initDone = false;
            requestAdded = false;
            cnt = 0;
        }

        public void Init(Int64 usrId)
        {
            reqList = new ArrayList();

            MeGlob.user = new User(usrId, "");

            initDone = true;
        }

        public void AddRequest(Int64 procNo, string xmlReq, Int64 key)
        {
            CheckInitDone();

            ServerRequest newPara = new ServerRequest();
            requestAdded = true;
            // Ids start at 1; checked makes overflow throw instead of wrapping to a negative id.
            cnt = checked(cnt + 1);
            newPara.id = cnt;
            newPara.key = key;
            newPara.xml = xmlReq;
            newPara.procNo = procNo;
            reqList.Add(newPara);
        }

        public bool GetResponse(ref Collection outResponseList)
        {
            CheckInitDone();

            bool ret;
            System.Int64 retId;
            string outResponse;
            string outXmlStr;
            // Nothing is removed from reqList after sending, so a later GetResponse sends these
            // requests again.
            outXmlStr = this.CreateXML();
            outResponse = "";
            retId = 0;

            // Replaced before sending so a failed call leaves the caller an empty collection, not
            // its old one.
            outResponseList = new Collection();
            ret = SipServerComm.SimpleInterface.ExecuteProcessF(SipServerComm.ServerObject.Type.RequestManagerUtf8Send, outXmlStr, ref outResponse, ref retId, false);
            if (ret)
            {
                outResponseList = this.CreateResponseList(outResponse);
            }
            return ret;
        }
        
        private Collection CreateResponseList(string inXmlStr)
        {
            int key;
            ServerResponse newPara;
            Collection list = new Collection();
            Int64 retId;
            Manager xmlMan = new Manager(inXmlStr);

            key = -1;
            string response = "";

            // Invalid XML or a missing ResponseList table yields an empty collection.
            if (xmlMan.IsValid && xmlMan.SetTable("ResponseList"))
            {
                while (!xmlMan.EOF)
                {
                    newPara = new ServerResponse();
                    // The key is narrowed to int under checked, so a value outside int range
                    // throws OverflowException.
                    key = checked((int)xmlMan.get_ValNum("key"));
                    retId = xmlMan.get_ValNum("retId");
                    response = xmlMan.get_Value("response");
                    newPara.key = key;
                    newPara.retId = retId;
                    newPara.xml = response;

                    // Entries are keyed by the key text, e.g. key 7 becomes "7"; a repeated key
                    // makes Collection.Add throw.
                    list.Add(newPara, key.ToString(), null, null);

                    xmlMan.MoveNext();
                }
            }
            return list;
        }
        private string CreateXML()
        {
            ServerRequest serverRequest;
            string outXmlStr = "";

            Manager xmlMan = new Manager();

            outXmlStr = "";

            // Sorting by id sends requests in the order AddRequest received them.
            IxsaLix.Collections.SortedList sortedList = new IxsaLix.Collections.SortedList(this.reqList, "id", IxsaLix.Collections.SortedList.AttributeType.Int);
            serverRequest = (ServerRequest)sortedList.First;

            // info
            xmlMan.AddTable("Info");
            xmlMan.AddField("usrId");
            xmlMan.AddNew();
            xmlMan.set_ValNum("usrId", MeGlob.user.Id);

            // request
            xmlMan.AddTable("RequestList");
            xmlMan.AddField("id");
            xmlMan.AddField("key");
            xmlMan.AddField("xmlReq");
            xmlMan.AddField("procNo");

            while (serverRequest != null)
            {
                xmlMan.AddNew();
                xmlMan.set_ValNum("id", serverRequest.id);
                xmlMan.set_ValNum("key", serverRequest.key);
                xmlMan.set_ValStr("xmlReq", serverRequest.xml);
                xmlMan.set_ValNum("procNo", serverRequest.procNo);

                serverRequest = (ServerRequest)sortedList.Next;
            }
            outXmlStr = xmlMan.Source;
            return outXmlStr;

        }

        private void CheckInitDone()
        {
            if (!this.initDone)
            {
                throw new IxsaLix.Exceptions.SipNotInitializedException();
            }
        }
        private void CheckRequestAdded()
        {
            if (!this.requestAdded)
            {
                throw new IxsaLix.Exceptions.SipInvalidDataException("No request added.");
            }
        }



    }
}
