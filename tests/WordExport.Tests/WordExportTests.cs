using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DocumentFormat.OpenXml.Packaging;
using static IxsaLix.Data.XML;
using SipServerComm;
using Xunit;
using Word = DocumentFormat.OpenXml.Wordprocessing;

namespace WordExport.Tests
{
    /// <summary>
    /// The Word export (052) as the host opens it: FormExportSetting with the documents of a result
    /// list; the .docx it writes is read back.
    /// </summary>
    public class WordExportTests
    {
        /// <summary>
        /// The user that OpenScreen passes to SetDocIdsAndUsrId for every test.
        /// </summary>
        private static readonly IxsaLix.Types.User Anna = new IxsaLix.Types.User(7, "anna");

        /// <summary>The server's replies: one comment status through the request manager, and one patent.</summary>
        private static InternServer Register()
        {
            return InternServer.Register((p, req) =>
            {
                if (p == (int)ServerObject.Type.RequestManagerUtf8Send)
                {
                    Manager st = new Manager();
                    // The status list travels as the text of the response field, one level inside
                    // the ResponseList table that the request manager reads.
                    InternServer.AddTable(st, "CmtStatusList", new[] { "statId", "txt", "val", "pms", "clr", "ico" }, new object[] { "1", "relevant", "5", "0", "0", "" });
                    Manager x = new Manager();
                    // Key 1 and retId 0 are the values this stub gives the one response row.
                    InternServer.AddTable(x, "ResponseList", new[] { "key", "retId", "response" }, new object[] { "1", "0", st.Source });
                    return x.Source;
                }
                if (p == (int)ServerObject.Type.C_DATADOWNLOAD)
                {
                    Manager x = new Manager();
                    // Every table uses docId 501, the id the tests pass to OpenScreen; the Family
                    // row's memId 101 matches the member id they pass.
                    InternServer.AddTable(x, "Title", new[] { "docId", "title", "orgCC", "orgDocNo", "orgKd", "orgLg" }, new object[] { "501", "Pump", "", "", "", "en" });
                    InternServer.AddTable(x, "Abstract", new[] { "docId", "abst", "orgCC", "orgDocNo", "orgKd", "orgLg" }, new object[] { "501", "A pump that moves water.", "", "", "", "en" });
                    InternServer.AddTable(x, "Applicant", new[] { "docId", "auId", "ass" }, new object[] { "501", "11", "ACME" });
                    // The DateTime cells go through set_ValDate in AddTable, and the other cells
                    // are stored as text.
                    InternServer.AddTable(x, "Family", new[] { "docId", "memId", "famId", "cc", "docNo", "kd", "filed", "pubDat", "rs", "appcc", "appno", "appkd" },
                                          new object[] { "501", "101", "9", "EP", "1234567", "A1", new DateTime(2019, 2, 1), new DateTime(2020, 3, 1), "4", "EP", "19150001", "A" });
                    InternServer.AddTable(x, "Biblio", new[] { "docId", "pubDat", "filed", "rs", "priocc", "priono", "priokd", "priofiled" },
                                          new object[] { "501", new DateTime(2020, 3, 1), new DateTime(2019, 2, 1), "4", "DE", "1000", "A", new DateTime(2018, 1, 1) });
                    return x.Source;
                }
                // Every registered procedure without its own branch, UserOption and InAddFldNew
                // among them, gets an empty reply.
                return "";
            }, (int)ServerObject.Type.RequestManagerUtf8Send, (int)ServerObject.Type.C_DATADOWNLOAD, (int)ServerObject.Type.UserOption, (int)ServerObject.Type.InAddFldNew);
        }

        private static string TempFile(string name)
        {
            string path = Path.Combine(Path.GetTempPath(), name);
            // A leftover from an earlier run is deleted, so a file found afterwards can only come
            // from this export.
            if (File.Exists(path)) File.Delete(path);
            return path;
        }

        /// <summary>Opens the export screen for the documents, clears every check box and ticks the given ones.</summary>
        private static FormExportSetting OpenScreen(int[] docIds, long[] memIds, params string[] ticks)
        {
            FormExportSetting frm = new FormExportSetting();
            frm.SetDocIdsAndUsrId(docIds, memIds, Anna);
            frm.Show();
            // The clear-all click must come before the ticks, or it would undo them.
            InternServer.ClickControl(InternServer.Find<Control>(frm, "btnChkAll"));
            foreach (string chk in ticks) InternServer.Find<CheckBox>(frm, chk).Checked = true;
            return frm;
        }

        [Fact]
        public void ExportWritesTheDocumentsTextToDocx()
        {
            InternServer svr = Register();
            string path = TempFile("wordexport.docx");
            FormExportSetting frm = OpenScreen(new[] { 501 }, new[] { 101L }, "chkAbst", "chkApp", "chkDocNoLink");
            // The timer starts before OK, because the modal save dialog that OK opens blocks this
            // thread; the timer's ticks run inside that dialog's message loop.
            Timer tm = InternServer.SavingAs(path);
            try
            {
                InternServer.ClickControl(InternServer.Find<Control>(frm, "btnOk"));
                // the screen closes itself once the export thread is done
                InternServer.WaitFor(() => frm.IsDisposed);
            }
            finally
            {
                // The timer is stopped even when waiting fails, so it cannot answer the save
                // dialog of a later test.
                tm.Stop();
            }

            List<string> paras;
            using (WordprocessingDocument doc = WordprocessingDocument.Open(path, false))
            {
                // Descendants also finds paragraphs inside table cells, such as the applicant
                // "ACME".
                paras = doc.MainDocumentPart.Document.Body.Descendants<Word.Paragraph>().Select(p => p.InnerText).ToList();
                // the margin row above the applicants is a row of the table, not one inside another row
                Assert.DoesNotContain(doc.MainDocumentPart.Document.Body.Descendants(), e => e.LocalName == "tr" && e.Parent.LocalName == "tr");
                // a run's properties, where it has any, are its first child (the heading's run too)
                Assert.All(doc.MainDocumentPart.Document.Body.Descendants<Word.Run>().Where(r => r.Elements<Word.RunProperties>().Any()), r => Assert.IsType<Word.RunProperties>(r.FirstChild));
            }
            Assert.Contains("EP 1234567 A1 - Pump", paras);
            Assert.Contains("A pump that moves water.", paras);
            Assert.Contains("ACME", paras);
            // The publication date of the Family row appears in the current culture's short date
            // form after the number.
            Assert.Contains(paras, p => p.StartsWith("EP 1234567 A1 (" + new DateTime(2020, 3, 1).ToShortDateString()));
            // One download request carries all the data for the document.
            Assert.Equal(1, svr.CountFor(ServerObject.Type.C_DATADOWNLOAD));
        }

        [Fact]
        public void ExportIntoTemplateFollowsTheTemplatesText()
        {
            Register();
            string tpl = TempFile("wordexport_template.dotx");
            using (WordprocessingDocument t = WordprocessingDocument.Create(tpl, DocumentFormat.OpenXml.WordprocessingDocumentType.Template))
            {
                // The template holds one line of text and section properties; the test expects
                // both to survive into the exported file.
                t.AddMainDocumentPart().Document = new Word.Document(new Word.Body(new Word.Paragraph(new Word.Run(new Word.Text("ACME Patent Department"))), new Word.SectionProperties()));
            }
            string path = TempFile("wordexport_template.docx");
            FormExportSetting frm = OpenScreen(new[] { 501 }, new[] { 101L }, "chkAbst");
            // the user picks the template in the template dialog
            Timer tmTpl = InternServer.Answering(f => f is FormTemplate, f =>
            {
                InternServer.Find<TextBox>(f, "txtTemplateFile").Text = tpl;
                InternServer.ClickControl(InternServer.Find<Control>(f, "btnOk"));
            });
            Timer tm = InternServer.SavingAs(path);
            try
            {
                InternServer.ClickControl(InternServer.Find<Control>(frm, "btnTemplate"));
                InternServer.ClickControl(InternServer.Find<Control>(frm, "btnOk"));
                InternServer.WaitFor(() => frm.IsDisposed);
            }
            finally
            {
                tm.Stop();
                tmTpl.Stop();
                // The chosen template stays in the process-wide Word options, so it is cleared
                // here to keep later exports free of it.
                Options.Word.TemplatePath = "";
            }

            using (WordprocessingDocument doc = WordprocessingDocument.Open(path, false))
            {
                // The result is saved as a document, though it was built from a template.
                Assert.Equal(DocumentFormat.OpenXml.WordprocessingDocumentType.Document, doc.DocumentType);
                Word.Body body = doc.MainDocumentPart.Document.Elements<Word.Body>().Single();
                // Empty paragraphs are dropped, so paras[0] is the first line with text, which
                // must be the template's own line ahead of the exported content.
                List<string> paras = body.Elements<Word.Paragraph>().Select(p => p.InnerText).Where(p => p != "").ToList();
                Assert.Equal("ACME Patent Department", paras[0]);
                Assert.Contains("A pump that moves water.", paras);
                // The exported content goes in before the section properties, which stay the last
                // child of the body.
                Assert.IsType<Word.SectionProperties>(body.LastChild);
            }
        }

        [Fact]
        public void NothingIsExportedWithoutDocumentsOrWhereNoFileCanBeWritten()
        {
            // no documents: OK sends no download and the screen stays open
            InternServer svr = Register();
            // Empty id arrays mean there is no document to export.
            FormExportSetting frm = OpenScreen(new int[0], new long[0], "chkAbst");
            InternServer.ClickControl(InternServer.Find<Control>(frm, "btnOk"));
            // One pass of the message loop lets the click's work run before the checks.
            Application.DoEvents();
            Assert.Equal(0, svr.CountFor(ServerObject.Type.C_DATADOWNLOAD));
            Assert.False(frm.IsDisposed);
            frm.Close();

            // a folder where no file can be created: the user is told, no file is left, the screen closes
            string path = "/proc/wordexport.docx";
            frm = OpenScreen(new[] { 501 }, new[] { 101L }, "chkAbst");
            bool told = false;
            Timer tm = InternServer.SavingAs(path);
            Timer tmMsg = InternServer.Answering(f => f is IxsaLix.Dialogs.SipDialog, f =>
            {
                told = true;
                // The close is posted with BeginInvoke, so it runs after the timer's handler has
                // returned.
                f.BeginInvoke((Action)(() => f.Close()));
            });
            try
            {
                InternServer.ClickControl(InternServer.Find<Control>(frm, "btnOk"));
                InternServer.WaitFor(() => frm.IsDisposed);
            }
            finally
            {
                tm.Stop();
                tmMsg.Stop();
            }
            // The user saw a SipDialog, and the export left no file behind.
            Assert.True(told);
            Assert.False(File.Exists(path));
        }
    }
}
