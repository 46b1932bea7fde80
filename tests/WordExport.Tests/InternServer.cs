using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MessageCompClient;
using Xunit;

// SipServerComm, the export options and the forms are process-wide, so the tests run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace WordExport.Tests
{
    /// <summary>
    /// Answers the procedures that a test hands to SipServerComm's intern server object, as the
    /// server would: Answer gets the procedure number and the request and gives the reply.
    /// </summary>
    public class InternServer : IMessageComp
    {
        public Func<int, string, string> Answer;
        public readonly List<KeyValuePair<int, string>> Requests = new List<KeyValuePair<int, string>>();

        public static InternServer Register(Func<int, string, string> answer, params int[] procNo)
        {
            // SipServerComm reads the proxy settings from config.ini before its first request; a
            // portable run keeps it beside the program.
            LicenceInfo.LicenceInfo.IsPortable = true;
            string config = Application.StartupPath + "\\config.ini";
            if (!System.IO.File.Exists(config)) System.IO.File.WriteAllText(config, "[Client]\r\nHostname=127.0.0.1\r\n");
            InternServer s = new InternServer();
            s.Answer = answer;
            SipServerComm.SimpleInterface.SetInternServerServices(procNo);
            SipServerComm.SimpleInterface.SetInternServerObject(s);
            return s;
        }

        public MessageCompResponse ExecuteProcess(int procNo, string inXML)
        {
            lock (Requests) Requests.Add(new KeyValuePair<int, string>(procNo, inXML));
            MessageCompResponse r = new MessageCompResponse();
            r.ReturnStr = Answer(procNo, inXML);
            return r;
        }

        public int UserId { get; set; }

        public int CountFor(SipServerComm.ServerObject.Type procNo)
        {
            lock (Requests) return Requests.Count(r => r.Key == (int)procNo);
        }

        /// <summary>Adds a table with the given fields and rows to x.</summary>
        public static void AddTable(IxsaLix.Data.XML.Manager x, string name, string[] fields, params object[][] rows)
        {
            x.AddTable(name);
            foreach (string f in fields) x.AddField(f);
            foreach (object[] r in rows)
            {
                x.AddNew();
                for (int i = 0; i < fields.Length; i++)
                {
                    if (r[i] is DateTime) x.set_ValDate(fields[i], (DateTime)r[i]);
                    else x.set_ValStr(fields[i], r[i].ToString());
                }
            }
        }

        /// <summary>
        /// Runs act on the UI thread whenever a visible form that pick finds is open (a user's
        /// answer to a dialog), until the returned timer is stopped.
        /// </summary>
        public static Timer Answering(Func<Form, bool> pick, Action<Form> act)
        {
            Timer tm = new Timer { Interval = 100 };
            bool busy = false;
            tm.Tick += (s, e) =>
            {
                if (busy) return;
                foreach (Form f in Application.OpenForms.Cast<Form>().ToArray())
                {
                    if (f.Visible && pick(f))
                    {
                        busy = true;
                        try { act(f); } finally { busy = false; }
                    }
                }
            };
            tm.Start();
            return tm;
        }

        /// <summary>Types the file name into a shown save dialog (Mono's own) and clicks Save.</summary>
        public static Timer SavingAs(string path)
        {
            return Answering(f => DialogOf(f) is SaveFileDialog, f =>
            {
                CommonDialog dlg = DialogOf(f);
                Member<ComboBox>(dlg, "fileNameComboBox").Text = path;
                Member<Button>(dlg, "openSaveButton").PerformClick();
            });
        }

        private static CommonDialog DialogOf(Form f)
        {
            FieldInfo fld = f.GetType().GetField("owner", BindingFlags.Instance | BindingFlags.NonPublic);
            return fld == null ? null : fld.GetValue(f) as CommonDialog;
        }

        private static T Member<T>(object o, string name) where T : class
        {
            for (Type tp = o.GetType(); tp != null; tp = tp.BaseType)
            {
                FieldInfo fld = tp.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic);
                if (fld != null) return (T)fld.GetValue(o);
            }
            return null;
        }

        /// <summary>Lets the forms' threads and timers run until cond holds (at most 30 s).</summary>
        public static void WaitFor(Func<bool> cond)
        {
            DateTime until = DateTime.Now.AddSeconds(30);
            while (!cond() && DateTime.Now < until)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
            Assert.True(cond(), "timed out");
        }

        public static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true)[0];
        }

        /// <summary>A click on a control that has no PerformClick (IxsaLix's SipSimpleButton).</summary>
        public static void ClickControl(Control c)
        {
            typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(c, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0) });
        }
    }
}
