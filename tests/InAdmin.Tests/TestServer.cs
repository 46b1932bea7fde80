using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace InAdmin.Tests
{
    /// <summary>
    /// The central server for the tests, on 127.0.0.1, with the client's key exchange: answers the
    /// login (a super admin for admin), the tree (50), the rights (61) and a user lookup (20) with a
    /// small network in the attribute form that InAdmin's MyXml reads, refuses a login without a
    /// name, and keeps every request it gets.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class TestServer : MsgCompWCFSvc.Itf
    {
        public readonly List<KeyValuePair<long, string>> Requests = new List<KeyValuePair<long, string>>();
        private string svrPubKey = "", svrPvtKey = "", clientPubKey = "";
        private readonly MsgCompClient.Cryption crypt = new MsgCompClient.Cryption();
        private readonly MsgCompClient.Tools tls = new MsgCompClient.Tools();

        public TestServer()
        {
            crypt.CrteKeyPair(ref svrPubKey, ref svrPvtKey);
        }

        public string Answer(long procNo, string request, ref long retCode)
        {
            lock (Requests)
                Requests.Add(new KeyValuePair<long, string>(procNo, request));
            switch (procNo)
            {
                case 9:
                    if (request.Contains("usrnme=\"\""))
                    {
                        retCode = -1;
                        return "Invalid Login";
                    }
                    return "<Search><result><COL usrid=\"11\" issuperadm=\"" + (request.Contains("usrnme=\"admin\"") ? "1" : "0") + "\" /></result></Search>";
                case 50:
                    return "<Search><sgt>" +
                        "<COL id=\"1\" parid=\"100000001\" famcnt=\"10\" txt=\"All\" dsc=\"Every family\" cmt=\"\" />" +
                        "<COL id=\"2\" parid=\"1\" famcnt=\"4\" txt=\"Motors\" dsc=\"Electric motors\" cmt=\"\" />" +
                        "<COL id=\"3\" parid=\"1\" famcnt=\"2500\" txt=\"Batteries\" dsc=\"\" cmt=\"\" />" +
                        "<COL id=\"22\" parid=\"3\" famcnt=\"1\" txt=\"Cells\" dsc=\"Battery cells\" cmt=\"\" />" +
                        "</sgt></Search>";
                case 61:
                    return "<Search><usr>" +
                        "<COL usrid=\"11\" usrnme=\"admin\" nme=\"Adler\" prenme=\"Anna\" email=\"anna@net.example\" />" +
                        "<COL usrid=\"12\" usrnme=\"bmeier\" nme=\"Meier\" prenme=\"Berta\" email=\"berta@net.example\" />" +
                        "<COL usrid=\"13\" usrnme=\"cweber\" nme=\"Weber\" prenme=\"Carl\" email=\"carl@net.example\" />" +
                        "</usr><inusrgrp>" +
                        "<COL usrgrpid=\"21\" grpterm=\"Admins\" owner=\"11\" />" +
                        "<COL usrgrpid=\"22\" grpterm=\"Engineers\" owner=\"11\" />" +
                        "</inusrgrp><inusrgrprel>" +
                        "<COL usrgrpid=\"21\" usrid=\"11\" /><COL usrgrpid=\"22\" usrid=\"12\" />" +
                        "</inusrgrprel><insgtpms>" +
                        "<COL sgtid=\"1\" usrgrpid=\"21\" pms=\"8\" viewer=\"0\" />" +
                        "<COL sgtid=\"2\" usrgrpid=\"22\" pms=\"1\" viewer=\"1\" />" +
                        "</insgtpms></Search>";
                case 20:
                    return "<Search><result><COL usrid=\"14\" usrnme=\"dkraus\" nme=\"Kraus\" prenme=\"Dora\" email=\"dora@net.example\" /></result></Search>";
                default:
                    return "<Search />";
            }
        }

        /// <summary>
        /// The requests with this number, oldest first.
        /// </summary>
        public List<string> Sent(long procNo)
        {
            lock (Requests)
                return Requests.Where(r => r.Key == procNo).Select(r => r.Value).ToList();
        }

        public int GetSnStr(ref string snStr, string pubKeyClient, ref string errMsg)
        {
            clientPubKey = pubKeyClient;
            snStr = "20240101000000000001";
            return 1;
        }

        public int GetPubKeys(string snStr, string pubKeyClient, ref string pubKeySvr, ref string pubKeySvrTme, ref string errMsg)
        {
            if (!string.IsNullOrEmpty(pubKeyClient)) clientPubKey = pubKeyClient;
            pubKeySvr = svrPubKey;
            pubKeySvrTme = "20240101000000";
            return 1;
        }

        public int SyncEncRequest(string typStr, ref string xmlStr, long procNo, ref long retCode, ref string pubKeySvrtme, ref string errMsg, ref string snStr, string pubKeySvr)
        {
            string request = crypt.DecryptByKey(xmlStr, svrPvtKey);
            if (request == null) return -1;
            retCode = 0;
            xmlStr = crypt.EncryptByKey(tls.ComprssStrng(Answer(procNo, tls.DecomprssStrng(request), ref retCode)), clientPubKey);
            return 1;
        }

        public int SyncRequest(string typStr, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr)
        {
            retCode = 0;
            xmlStr = Answer(procNo, xmlStr, ref retCode);
            return 1;
        }

        public int SymmSyncEncRequest(string typstr, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr) { throw new NotSupportedException(); }
        public int SymmSyncEncLogin(string typstr, string pubKeyClient, ref string xmlStr, long procNo, ref long retCode, ref string errMsg, ref string snStr, ref string symmKey) { throw new NotSupportedException(); }
        public bool SetDownMsg(ref string errMsg, string pw, string downMsg) { throw new NotSupportedException(); }
        public bool InitSvrLst(ref string errMsg, string pw) { throw new NotSupportedException(); }
        public bool SetSvrObjStat(ref string errMsg, string pw, string ipAdr, int stat) { throw new NotSupportedException(); }
        public bool SetLogs(ref string errMsg, string pw, bool mainLog, bool inOutLog) { throw new NotSupportedException(); }
        public object[] GetDownLst(ref string errMsg) { throw new NotSupportedException(); }
        public bool SetProcNoStat(ref string errMsg, string pw, long procNo, int stat) { throw new NotSupportedException(); }
        public object[] GetDownProcNoLst(ref string errMsg) { throw new NotSupportedException(); }
    }

    /// <summary>
    /// Hosts TestServer, sets the client's data folder (registry value DataPath, where the options
    /// component reads it) beside the test assembly, points its MsgComp\config.ini at TestServer and
    /// at an HTTP proxy on this machine that answers the client's status file with "msg:" (no
    /// message), and runs InAdmin's screens on one UI thread. A watcher answers the dialogs as a
    /// user would: frmExport is accepted as it is preset, every other dialog (message boxes, the
    /// client's error dialog) is closed and its text kept.
    /// </summary>
    public class InAdminFixture : IDisposable
    {
        public readonly TestServer Server = new TestServer();
        public readonly List<string> DialogTexts = new List<string>();
        private readonly object oldDataPath = SetDataPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iNavData"));
        private readonly ServiceHost host;
        private readonly TcpListener proxy = new TcpListener(IPAddress.Loopback, 0);
        private Control invoker;
        private bool stopWatching;

        public InAdminFixture()
        {
            MsgCompClient.Tools tools = new MsgCompClient.Tools();
            string configPath = tools.GetConfigPath();
            if (File.Exists(configPath)) File.Delete(configPath);
            TcpListener l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int wcfPort = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            proxy.Start();
            tools.SetIniVal("config.ini", "Client", "Hostname", "127.0.0.1", configPath);
            tools.SetIniVal("config.ini", "Client", "WcfPort", wcfPort.ToString(), configPath);
            tools.SetIniVal("config.ini", "Client", "ProxyName", "127.0.0.1", configPath);
            tools.SetIniVal("config.ini", "Client", "ProxyPort", ((IPEndPoint)proxy.LocalEndpoint).Port.ToString(), configPath);
            new MsgCompClient.MySettings().ClearSettings();
            MsgCompClient.Session.snStr = "";

            WSHttpBinding binding = new WSHttpBinding(SecurityMode.None);
            binding.MaxReceivedMessageSize = int.MaxValue;
            binding.ReaderQuotas.MaxStringContentLength = int.MaxValue;
            host = new ServiceHost(Server, new Uri("http://127.0.0.1:" + wcfPort + "/MsgCompWCFSvc"));
            host.AddServiceEndpoint(typeof(MsgCompWCFSvc.Itf), binding, "");
            host.Open();
            Start(ServeProxy);

            ManualResetEvent ready = new ManualResetEvent(false);
            Exception uiErr = null;
            Start(() =>
            {
                try
                {
                    // The client calls WCF on this thread and blocks it till the reply. Mono's HttpWebRequest,
                    // begun here when the connection is ready at once, hands the reply on through this thread's
                    // SynchronizationContext; WinForms' one would queue it to the blocked thread, which then
                    // waits for the send timeout (five minutes). Without it the reply comes on the thread pool.
                    WindowsFormsSynchronizationContext.AutoInstall = false;
                    invoker = new Control();
                    invoker.CreateControl();
                }
                catch (Exception ex)
                {
                    uiErr = ex;
                }
                ready.Set();
                if (uiErr == null) Application.Run();
            });
            ready.WaitOne();
            if (uiErr != null) throw new Exception("The UI thread did not start: " + uiErr.Message, uiErr);
            Start(AnswerDialogs);
        }

        /// <summary>
        /// Sets the registry value DataPath and returns the value it had; null removes it again.
        /// </summary>
        private static object SetDataPath(object path)
        {
            const string keyName = "Software\\ValteTor\\InventionNavigator";
            Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName);
            object old = key.GetValue("DataPath");
            if (path != null) key.SetValue("DataPath", path); else key.DeleteValue("DataPath", false);
            bool isEmpty = key.ValueCount == 0 && key.SubKeyCount == 0;
            key.Close();
            if (isEmpty) Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(keyName, false);
            return old;
        }

        private static void Start(ThreadStart run)
        {
            Thread th = new Thread(run);
            th.IsBackground = true;
            th.SetApartmentState(ApartmentState.STA);
            th.Start();
        }

        /// <summary>
        /// Runs the action on the UI thread (at once when called there) and passes on its exception.
        /// The wait is longer than the message client's send timeout (five minutes).
        /// </summary>
        public void Ui(Action action)
        {
            if (!invoker.InvokeRequired)
            {
                action();
                return;
            }
            Exception err = null;
            IAsyncResult done = invoker.BeginInvoke((MethodInvoker)delegate
            {
                try { action(); }
                catch (Exception ex) { err = ex; }
            });
            if (!done.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(10))) throw new TimeoutException("The UI thread did not answer within ten minutes.");
            if (err != null) throw new Exception("On the UI thread: " + err.Message, err);
        }

        public T Ui<T>(Func<T> func)
        {
            T result = default(T);
            Ui(() => { result = func(); });
            return result;
        }

        /// <summary>
        /// Waits up to ten seconds for the condition, checked on the UI thread.
        /// </summary>
        public bool WaitFor(Func<bool> condition)
        {
            for (int i = 0; i < 100; i++)
            {
                if (Ui(condition)) return true;
                Thread.Sleep(100);
            }
            return false;
        }

        private void ServeProxy()
        {
            try
            {
                while (true)
                {
                    using (TcpClient client = proxy.AcceptTcpClient())
                    {
                        NetworkStream strm = client.GetStream();
                        StreamReader reader = new StreamReader(strm);
                        while (!string.IsNullOrEmpty(reader.ReadLine())) { }
                        byte[] reply = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nContent-Length: 4\r\nConnection: close\r\n\r\nmsg:");
                        strm.Write(reply, 0, reply.Length);
                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Looks at the open forms on the UI thread every 200 ms; a modal dialog's own message loop
        /// runs the check too.
        /// </summary>
        private void AnswerDialogs()
        {
            while (!stopWatching)
            {
                Thread.Sleep(200);
                invoker.BeginInvoke((MethodInvoker)AnswerDialogsOnce);
            }
        }

        private void AnswerDialogsOnce()
        {
            foreach (Form dlg in Application.OpenForms.Cast<Form>().ToArray())
            {
                if (!dlg.Visible || dlg is frmLogin || dlg is frmSgtAdmin || dlg is frmBigView)
                    continue;
                if (dlg is frmExport)
                {
                    ((Button)dlg.Controls.Find("cmdAccept", true)[0]).PerformClick();
                    continue;
                }
                lock (DialogTexts)
                    DialogTexts.Add(dlg.Text + ": " + string.Join(" ", dlg.Controls.Cast<Control>().Select(c => c.Text)));
                dlg.Close();
            }
        }

        public void Dispose()
        {
            stopWatching = true;
            host.Close();
            proxy.Stop();
            SetDataPath(oldDataPath);
        }
    }

    [CollectionDefinition("InAdmin")]
    public class InAdminCollection : ICollectionFixture<InAdminFixture> { }
}
