/*
 * Walks a list of patent documents for a Word export and exposes the fields of the current one.
 * SetDocIdsAndOpt builds one Document per id with a field mask derived from Options.Word. Next
 * then moves a cursor over them, downloads them in batches of up to m_steps as the cursor passes
 * the downloaded range, and fetches page images when figures are exported. Most properties read
 * the current document's Values dictionary keyed by DownloadParameter; the text and biblio ones
 * return empty strings, empty arrays or DateTime.MinValue when a key is absent, while the family
 * and comment ones cast the entry directly. SetDocFamHighCmt must run for each document before the
 * last-comment and highest-status accessors are read, and GetPatentTitle must run before
 * PatentTitle.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using SipImageDownload;
using SipServerComm;
using IPCSelect;
using DocDataDownload;
using InExport;
using LngSelect;
using System.Drawing;
using IxsaLix.Types;
using IxsaLix.Imaging;
using System.Drawing.Imaging;
using System.IO;
using Document = DocDataDownload.Document;
using ExtendedInterface = LngSelect.ExtendedInterface;

namespace WordExport
{
    /// <summary>
    /// Holds the export's document list, the cursor into it and per-document state (current
    /// document, its images, the chosen comments), all of which the properties read.
    /// </summary>
    public class DataDownload
    {

        /// <summary>
        /// All documents of the export in the order of the ids given; null until SetDocIdsAndOpt
        /// runs, so MaxValue and Next need that call first.
        /// </summary>
        protected List<Document> m_docLst;
        /// <summary>
        /// Separate documents carrying only Title and Family; filled by GetPatentTitle and read by
        /// PatentTitle.
        /// </summary>
        protected Document[] m_PatentTitleList;
        /// <summary>
        /// Field mask shared by every Document in m_docLst; set by SetDownloadParameter before the
        /// documents are created.
        /// </summary>
        protected DownloadParameter m_dp;
        protected User m_usr;
        /// <summary>
        /// Cursor into m_docLst; -1 before the first Next.
        /// </summary>
        protected int m_index;
        /// <summary>
        /// Index of the last document already passed to the downloader; -1 while none has been.
        /// </summary>
        protected int m_downloadMax;
        /// <summary>
        /// Batch size for Download; it is lowered for the final batch and stays lowered afterwards.
        /// </summary>
        protected int m_steps;
        protected Document m_currentDocument;
        /// <summary>
        /// Figures of the current document; only Next assigns it, and only when m_downloadImg is
        /// true, so otherwise it stays null.
        /// </summary>
        protected Image[] m_imgList;
        /// <summary>
        /// Copied from Options.Word.ExportFigures by GetDownloadParameter.
        /// </summary>
        protected bool m_downloadImg;

        /// <summary>
        /// Placeholder comments dated at tick 0 with user -99, so any real comment with a later
        /// creation date replaces them in SetDocFamHighCmt. The three strings hold the status text
        /// of the comments chosen there.
        /// </summary>
        DocumentComment m_lastDocCmt = new DocumentComment(-1,-1,-1,-1,"",new DateTime(0),new User(-99,""),new DateTime(0),new User(-99,""));
        DocumentComment m_lastFamCmt = new DocumentComment(-1,-1,-1,-1,"",new DateTime(0),new User(-99,""),new DateTime(0),new User(-99,""));
        DocumentComment m_highValCmt = new DocumentComment(-1,-1,-1,-1,"",new DateTime(0),new User(-99,""),new DateTime(0),new User(-99,""));
        string m_lastDocCmtStat = "";
        string m_lastFamCmtStat = "";
        string m_highValCmtStat = "";

        /// <summary>
        /// Starts with the cursor and download mark at -1, so the first Next moves to index 0 and
        /// triggers the first batch; batches hold five documents.
        /// </summary>
        public DataDownload(User inUsr)
        {
            m_usr = inUsr;
            m_index = -1;
            m_steps = 5;
            m_downloadMax = -1;
        }

        /// <summary>
        /// Current cursor position: -1 before the first Next, and equal to the document count after
        /// Next has returned false.
        /// </summary>
        public int Value
        {
            get 
            {
                return m_index; 
            }
        }

        /// <summary>
        /// Total number of documents; needs SetDocIdsAndOpt to have run.
        /// </summary>
        public int MaxValue
        {
            get 
            {
                return m_docLst.Count; 
            }
        }

        /// <summary>
        /// Uses Published, so a document without Biblio data passes DateTime.MinValue to
        /// GetOpposition.
        /// </summary>
        public string OppositionDate
        {
            get
            {
                // The opposition rules stand in SipPatentMember.GetOpposition; its DateTime.MinValue
                // (no opposition period) is given as "-", which Tables leaves out.
                DateTime opp = SipPatentMember.GetOpposition(Published, CC, m_currentDocument.KD);
                return opp == DateTime.MinValue ? "-" : opp.ToShortDateString();
            }
        }
 
        /// <summary>
        /// The mask is computed first because each Document receives m_dp when it is constructed.
        /// Nothing is downloaded here, and the cursor and download mark are left as they are.
        /// </summary>
        public void SetDocIdsAndOpt(int[] docIds)
        {
            SetDownloadParameter();
            m_docLst = new List<Document>();
            foreach(int id in docIds)
            {
                m_docLst.Add(new Document(id,m_dp));
            }
        }

        /// <summary>
        /// Downloads the next batch after m_downloadMax. Example with 12 documents (maxCnt 11): the
        /// first call takes indices 0 to 4 and sets the mark to 4, the second takes 5 to 9, and the
        /// third finds 9+5 &gt; 11, shrinks m_steps to 2 and takes 10 and 11.
        /// </summary>
        public void Download()
        {
            int maxCnt = m_docLst.Count-1;
            if((m_downloadMax+m_steps)>maxCnt)
            {
                m_steps = maxCnt-m_downloadMax;
            }
            // Reached once every document has been downloaded (mark equals maxCnt), and also for
            // an empty list, where maxCnt and the mark are both -1.
            if(m_steps==0)
            {
                return;
            }
            Document[] list = new Document[m_steps];
            // Counting from 1 makes the first copied entry m_downloadMax+1, the first one not yet
            // downloaded.
            for(int i=1;i<=m_steps;i++)
            {
                list[i-1] = m_docLst[m_downloadMax+i];
            }
            // The mark advances before the downloader runs, so a later Next does not request this
            // batch again.
            m_downloadMax += m_steps;
            DataDownloader.Download(list,m_usr,LocalisationDb.SelectedLng);
        }

        /// <summary>
        /// Moves to the next document and returns false once past the end. With the default batch
        /// of five, downloads happen as the cursor reaches 0, 5, 10 and so on.
        /// </summary>
        public bool Next()
        {
            m_index++;
            // After the last document m_index equals Count; m_currentDocument keeps pointing at
            // the last one.
            if(m_index==m_docLst.Count)
            {
                return false;
            }
            // Downloading lazily here keeps the current document's data loaded before any property
            // reads it.
            if(m_downloadMax<m_index)
            {
                this.Download();
            }
            m_currentDocument = m_docLst[m_index];
            // Page images are fetched per document, not per batch, and replace the previous
            // document's images.
            if(m_downloadImg)
            {
                m_imgList = DownloadImages();
            }
            return true;
        }

        
        /// <summary>
        /// Runs only when the directory export option is set; otherwise m_PatentTitleList is left
        /// as it was. Unlike Download, all documents go to the downloader in one call.
        /// </summary>
        public void GetPatentTitle(int[] docIds)
        {
            if (Options.Word.ExportDirectory)
            {
                 // DownloadParameter is combined as flags; 0 is the empty mask.
                 DownloadParameter dp = 0;
                 dp |= DownloadParameter.Title;
                 dp |= DownloadParameter.Family;
                 m_PatentTitleList = new Document[docIds.Count()];

                 for (int i = 0; i < docIds.Count(); i++)
                 {
                     m_PatentTitleList[i] = new Document(docIds[i], dp);
                 }
                 DataDownloader.Download(m_PatentTitleList, m_usr, LocalisationDb.SelectedLng);
            }
        }

        /// <summary>
        /// Builds one line per document as document number, " - ", then title, or the fallback text
        /// when no title came back. Needs GetPatentTitle to have filled m_PatentTitleList.
        /// </summary>
        public List<string> PatentTitle()
        {
            List<string> titelList = new List<string>();

            foreach (Document doc in m_PatentTitleList)
            {
                if (doc.Values.ContainsKey(DownloadParameter.Title))
                {
                    titelList.Add(doc.GetDocNo() + " - " + ((FullTextValue)doc.Values[DownloadParameter.Title]).Text);
                }
                else
                {
                    titelList.Add(doc.GetDocNo() + " - no title availible");
                }

            }

            return titelList;
        }

        public string CC
        {
            get
            {
                return m_currentDocument.CC;
            }
        }

        public string KD
        {
            get
            {
                return m_currentDocument.KD;
            }
        }

        /// <summary>
        /// Same value as DocNo; No returns the bare number instead.
        /// </summary>
        public string CCDocNoKD
        {
            get
            {
                return m_currentDocument.GetDocNo();
            }
        }

        /// <summary>
        /// Looks up the current document's own member in the family list by its DocId, so the
        /// Family value must hold that entry. The three parts are joined with single spaces, e.g.
        /// CC "EP", AppNo "123" and AppKD "A" give "EP 123 A".
        /// </summary>
        public string ApplicationNo
        {
            get
            {
                FamilyValue fv = (FamilyValue)(m_currentDocument.Values[DownloadParameter.Family]);
                SipPatentMember spm = null;
                spm = fv.List[m_currentDocument.DocId];
                return spm.CC + " " + spm.AppNo + " " + spm.AppKD;
            }
        }

        /// <summary>
        /// Same lookup as ApplicationNo, joining the priority country, number and kind.
        /// </summary>
        public string PrioNo
        {
            get
            {
                FamilyValue fv = (FamilyValue)(m_currentDocument.Values[DownloadParameter.Family]);
                SipPatentMember spm = null;
                spm = fv.List[m_currentDocument.DocId];
                return spm.PrioCC + " " + spm.PrioAppNo + " " + spm.PrioKD;
            }
        }

        /// <summary>
        /// Scans every member instead of looking up by key and appends the FamId of each member
        /// whose DocId matches; returns "" when none matches.
        /// </summary>
        public string FamId
        {
            get
            {
                string famid = "";
                FamilyValue fv = (FamilyValue)(m_currentDocument.Values[DownloadParameter.Family]);
                foreach (SipPatentMember spm in fv.List.Values)
                {
                    if (spm.DocId == m_currentDocument.DocId)
                    {
                        famid += spm.FamId.ToString();
                    }
                }
                return famid;
            }
        }

        /// <summary>
        /// Casts the Family value without checking for it, like the other family properties.
        /// </summary>
        public DateTime PrioDate
        {
            get
            {
                FamilyValue fv = (FamilyValue)(m_currentDocument.Values[DownloadParameter.Family]);
                SipPatentMember spm = null;
                spm = fv.List[m_currentDocument.DocId];
                return spm.PrioFiled;
            }
        }

        /// <summary>
        /// Needs the Segment value, which GetDownloadParameter requests only when segments are
        /// exported.
        /// </summary>
        public string Segment
        {
            get
            {
                // Paths go into an ArrayList so GetSortedArrLst can sort them as strings.
                System.Collections.ArrayList lst = new System.Collections.ArrayList();
                SegmentValue sv = (SegmentValue)m_currentDocument.Values[DownloadParameter.Segment];
                // Every entry of SgtList is added.
                for (int i = 0; i < sv.SgtList.Count; i++)
                {
                    lst.Add(sv.GetSgtPath(sv.SgtList[i]));
                }
                // The cap passed on is the full segment count, which equals the size of the
                // collected list.
                return GetSortedArrLst(lst, sv.SgtList.Count);
            }
        }

        /// <summary>
        /// Sorts the list in place with its default comparer and joins at most maxCnt entries.
        /// Example: three paths with maxCnt 2 give the first two sorted paths and stop. With maxCnt
        /// 0, maxCnt-1 is -1, which no index equals, so every entry is written.
        /// </summary>
        private string GetSortedArrLst(System.Collections.ArrayList arrLst, int maxCnt)
        {
            string retString = "";
            arrLst.Sort();
            // Every element is written after sorting. Each line is
            // followed by a newline, so the result ends with a newline unless it is empty.
            for (int i = 0; i < arrLst.Count; i++)
            {
                retString += arrLst[i] + Environment.NewLine;

                if (i == (maxCnt - 1))
                {
                    break;
                }
            }
            return retString;
        }

        /// <summary>
        /// A non-empty OrgDocNO marks text taken from another document; that source is named in
        /// parentheses on its own line above the text.
        /// </summary>
        public string Title
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Title))
                {
                    FullTextValue ftv = (FullTextValue)m_currentDocument.Values[DownloadParameter.Title];
                    if (ftv.OrgDocNO != "")
                    {
                        return "(" + ftv.OrgCC + " " + ftv.OrgDocNO + " " + ftv.OrgKD + ")\r\n" + ftv.Text;
                    }
                    else
                    {
                        return ftv.Text;
                    }
                }
                return "";
            }
        }

        /// <summary>
        /// Returns a pair of label and text. When the own text is empty or OrgDocNO differs from
        /// the document number and a translation value exists, the first machine translation is
        /// returned with its label, or the own text with no label when the translation list is
        /// empty. An OrgDocNO of "" also differs from the number, so own text is replaced whenever
        /// a translation list has entries.
        /// </summary>
        public string[] Abstract
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Abstract))
                {
                    FullTextValue ftv = (FullTextValue)m_currentDocument.Values[DownloadParameter.Abstract];
                    TranslationValue tv = null;

                    if (m_currentDocument.Values.ContainsKey(DownloadParameter.Translation))
                    {
                        tv = (TranslationValue)m_currentDocument.Values[DownloadParameter.Translation];
                    }

                    if (string.IsNullOrEmpty(ftv.Text) || (ftv.OrgDocNO != m_currentDocument.DocNo.ToString()))
                    {
                        if (tv != null)
                        {
                            if (tv.AvailTransText.Count > 0)
                            {
                                return new string[2] { "(" + ExtendedInterface.MachineTranslation + ")", tv.AvailTransText[0].Abst };
                            }
                            else
                            {
                                return new string[2] { "", ftv.Text };
                            }
                        }
                    }
                    // Reached when no translation value exists or the text is the document's own;
                    // text from another document is labelled with its source.
                    if (ftv.OrgDocNO != "" && ftv.OrgDocNO != m_currentDocument.DocNo.ToString())
                    {
                        return new string[2] { "(" + ftv.OrgCC + " " + ftv.OrgDocNO + " " + ftv.OrgKD + ")", ftv.Text };
                    }
                    return new string[2] { "", ftv.Text };
                }
                return new string[2] { "", "" };
            }
        }

        /// <summary>
        /// Same selection as Abstract, but also entered when only a translation exists; then the
        /// translated claims are used, or an empty pair.
        /// </summary>
        public string[] Claim
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Claims) || m_currentDocument.Values.ContainsKey(DownloadParameter.Translation))
                {
                    FullTextValue ftv = null;
                    TranslationValue tv = null;

                    if (m_currentDocument.Values.ContainsKey(DownloadParameter.Claims))
                    {
                        ftv = (FullTextValue)m_currentDocument.Values[DownloadParameter.Claims];
                    }
                    if (m_currentDocument.Values.ContainsKey(DownloadParameter.Translation))
                    {
                        tv = (TranslationValue)m_currentDocument.Values[DownloadParameter.Translation];
                    }
                    // No own claims: the machine translation is the only possible source.
                    if (ftv == null)
                    {
                        if (tv != null && tv.AvailTransText.Count > 0)
                        {
                            return new string[2] { "(" + ExtendedInterface.MachineTranslation + ")", tv.AvailTransText[0].Clm };
                        }
                        return new string[2] { "", "" };
                    }

                    if (string.IsNullOrEmpty(ftv.Text) || (ftv.OrgDocNO != m_currentDocument.DocNo.ToString()))
                    {
                        if (tv != null)
                        {
                            if (tv.AvailTransText.Count > 0)
                            {
                                return new string[2] { "(" + ExtendedInterface.MachineTranslation + ")", tv.AvailTransText[0].Clm };
                            }
                            else
                            {
                                return new string[2] { "", ftv.Text };
                            }
                        }
                    }
                    if (ftv.OrgDocNO != "" && ftv.OrgDocNO != m_currentDocument.DocNo.ToString())
                    {
                        return new string[2] { "(" + ftv.OrgCC + " " + ftv.OrgDocNO + " " + ftv.OrgKD + ")", ftv.Text };
                    }
                    return new string[2] { "", ftv.Text };
                }
                return new string[2] { "", "" };
            }
        }

        /// <summary>
        /// Same selection as Claim, using the translated description.
        /// </summary>
        public string[] Description
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Description) || m_currentDocument.Values.ContainsKey(DownloadParameter.Translation))
                {
                    FullTextValue ftv = null;
                    TranslationValue tv = null;

                    if (m_currentDocument.Values.ContainsKey(DownloadParameter.Description))
                    {
                        ftv = (FullTextValue)m_currentDocument.Values[DownloadParameter.Description];
                    }
                    if (m_currentDocument.Values.ContainsKey(DownloadParameter.Translation))
                    {
                        tv = (TranslationValue)m_currentDocument.Values[DownloadParameter.Translation];
                    }
                    if (ftv == null)
                    {
                        if (tv != null && tv.AvailTransText.Count > 0)
                        {
                            return new string[2] { "(" + ExtendedInterface.MachineTranslation + ")", tv.AvailTransText[0].Dsc };
                        }
                        return new string[2] { "", "" };
                    }

                    if (string.IsNullOrEmpty(ftv.Text) || (ftv.OrgDocNO != m_currentDocument.DocNo.ToString()))
                    {
                        if (tv != null)
                        {
                            if (tv.AvailTransText.Count > 0)
                            {
                                return new string[2] { "(" + ExtendedInterface.MachineTranslation + ")", tv.AvailTransText[0].Dsc };
                            }
                            else
                            {
                                return new string[2] { "", ftv.Text };
                            }
                        }
                    }
                    if (ftv.OrgDocNO != "" && ftv.OrgDocNO != m_currentDocument.DocNo.ToString())
                    {
                        return new string[2] { "(" + ftv.OrgCC + " " + ftv.OrgDocNO + " " + ftv.OrgKD + ")", ftv.Text };
                    }
                    return new string[2] { "", ftv.Text };
                }
                return new string[2] { "", "" };
            }
        }

        /// <summary>
        /// Casts the stored number to LSType and returns its name; a number with no named member is
        /// written as digits by Enum.ToString.
        /// </summary>
        public string LegalStatus
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Biblio))
                {
                    BiblioValue bv = (BiblioValue)m_currentDocument.Values[DownloadParameter.Biblio];
                    LSType ls = 0;
                    ls = (LSType)bv.LegalState;
                    return ls.ToString();
                }
                return "";
            }
        }

        /// <summary>
        /// DateTime.MinValue stands for missing biblio data here and in Published.
        /// </summary>
        public DateTime Filed
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Biblio))
                {
                    BiblioValue bv = (BiblioValue)m_currentDocument.Values[DownloadParameter.Biblio];
                    return bv.Filed;
                }
                return DateTime.MinValue;
            }
        }

        public DateTime Published
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Biblio))
                {
                    BiblioValue bv = (BiblioValue)m_currentDocument.Values[DownloadParameter.Biblio];
                    return bv.Published;
                }
                return DateTime.MinValue;
            }
        }

        /// <summary>
        /// Names in the order the value's list enumerates them; the keys are dropped.
        /// </summary>
        public string[] Applicants
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Applicant))
                {
                    AppInvValue aiv = (AppInvValue)m_currentDocument.Values[DownloadParameter.Applicant];
                    string[] applst = new string[aiv.List.Count];
                    int idx = 0;
                    foreach (KeyValuePair<long, string> ele in aiv.List)
                    {
                        applst[idx] = ele.Value;
                        idx++;
                    }
                    return applst;
                }
                return new string[0];
            }
        }

        public string[] Inventors
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Inventor))
                {
                    AppInvValue aiv = (AppInvValue)m_currentDocument.Values[DownloadParameter.Inventor];
                    string[] invlst = new string[aiv.List.Count];
                    int idx = 0;
                    foreach (KeyValuePair<long, string> ele in aiv.List)
                    {
                        invlst[idx] = ele.Value;
                        idx++;
                    }
                    return invlst;
                }
                return new string[0];
            }
        }

        /// <summary>
        /// Resolves each stored id to an IPCItem through a new IPCSelect.Itf, keeping the stored
        /// order; empty array when no IPC value was downloaded.
        /// </summary>
        public IPCItem[] IPC
        {
            get
            {
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.IPC))
                {
                    IPCValue iv = (IPCValue)m_currentDocument.Values[DownloadParameter.IPC];
                    IPCSelect.Itf ipcItf = new IPCSelect.Itf();
                    IPCItem[] retList = new IPCItem[iv.List.Count];
                    for (int i = 0; i <= iv.List.Count - 1; i++)
                    {
                        retList[i] = ipcItf.GetItemById((int)iv.List[i]);
                    }
                    return retList;
                }
                else
                {
                    return new IPCItem[0];
                }
            }
        }

        /// <summary>
        /// The three CorporateAbstract accessors below cast the Comment value without a check, so
        /// callers test this first. An empty or null comment counts as none.
        /// </summary>
        public bool HasCorporateAbstract
        {
            get
            {
                if (!m_currentDocument.Values.ContainsKey(DownloadParameter.Comment))
                {
                    return false;
                }
                CommentValue cv = (CommentValue)m_currentDocument.Values[DownloadParameter.Comment];
                if (string.IsNullOrEmpty(cv.Comment))
                {
                    return false;
                }
                return true;
            }
        }

        public string CorporateAbstract
        {
            get
            {
                CommentValue cv = (CommentValue)m_currentDocument.Values[DownloadParameter.Comment];
                return cv.Comment;
            }
        }

        public string CorporateAbstractAuthor
        {
            get
            {
                CommentValue cv = (CommentValue)m_currentDocument.Values[DownloadParameter.Comment];
                return cv.UsrName;
            }
        }

        public DateTime CorporateAbstractLastMod
        {
            get
            {
                CommentValue cv = (CommentValue)m_currentDocument.Values[DownloadParameter.Comment];
                return cv.LMod;
            }
        }


        public string DocNo
        {
            get
            {
                return m_currentDocument.GetDocNo();
            }
        }

        public string No
        {
            get
            {
                return m_currentDocument.DocNo;
            }
        }

        /// <summary>
        /// Builds a viewer link with the numeric DocId as the last query value.
        /// </summary>
        public string GetDocumentLink()
        {
            return "http://www.patent-viewer.example/13_Data/PatentViewer.aspx?typ=1&ff=&d=" + m_currentDocument.DocId;
        }

        /// <summary>
        /// Downloads every page from the figure section's first page to its end; pages that fail
        /// are skipped. Returns an empty array when the document is not available or Figure is -1.
        /// </summary>
        protected Image[] DownloadImages()
        {
            SipImageDownload.Document doc = new SipImageDownload.Document(m_currentDocument.CC,m_currentDocument.DocNo,m_currentDocument.KD);
            List<Image> imgList = new List<Image>();
            string errorMsg = "";
            if(doc.CheckAvailable(ref errorMsg))
            {
                if(doc.Figure>-1)
                {
                    for(int i=doc.Figure;i<=doc.GetEndOfSection(doc.Figure);i++)
                    {
                        Image img = null;
                        if(doc.DownloadImage(i,ref img))
                        {
                            imgList.Add(img);
                        }
                    }
                }
            }
            return imgList.ToArray();
        }

        /// <summary>
        /// addAllMembers is set true, so the DocId test never decides and the comments of every
        /// family member are collected. Each comment is stamped with the CC, DocNo and KD of its
        /// member so callers can tell which member it belongs to.
        /// </summary>
        public DocumentComment[] Comments
        {
            get
            {
                List<DocumentComment> commentList = new List<DocumentComment>();
                FamilyValue fv = (FamilyValue)m_currentDocument.Values[DownloadParameter.Family];
                bool addAllMembers = true;
                foreach (SipPatentMember spm in fv.List.Values)
                {
                    if (addAllMembers || spm.DocId == m_currentDocument.DocId)
                    {
                        foreach (DocumentComment dc in spm.DocCmtCmtList.Values)
                        {
                            dc.CC = spm.CC;
                            dc.DocNo = spm.DocNo;
                            dc.KD = spm.KD;
                            commentList.Add(dc);
                        }
                    }
                }
                return commentList.ToArray();
            }
        }

        /// <summary>
        /// Finds the member with the comment's DocId and looks up the status text by StatId there;
        /// returns "" when no member matches.
        /// </summary>
        public string GetCommentInfo(DocumentComment cmt)
        {
            FamilyValue fv = (FamilyValue)m_currentDocument.Values[DownloadParameter.Family];
            foreach (SipPatentMember spm in fv.List.Values)
            {
                if (spm.DocId == cmt.DocId)
                {
                    return spm.DocCmtStatList[cmt.StatId].Text;
                }
            }
            return "";
        }

        /// <summary>
        /// Members in the family list's enumeration order, null entries included, unlike
        /// GetFamSorted.
        /// </summary>
        public SipPatentMember[] Fam
        {
            get
            {
                FamilyValue fv = (FamilyValue)m_currentDocument.Values[DownloadParameter.Family];
                SipPatentMember[] retList = new SipPatentMember[fv.List.Count];
                int idx = 0;
                foreach (KeyValuePair<long, SipPatentMember> ele in fv.List)
                {
                    retList[idx] = ele.Value;
                    idx++;
                }
                return retList;
            }
        }

        /// <summary>
        /// Fills the latest document comment, the latest family comment and the comment with the
        /// highest status. The fields start as placeholders dated tick 0, so any real comment
        /// replaces them. The fields are reset on each call, so no result of an earlier document
        /// carries over.
        /// </summary>
        public void SetDocFamHighCmt()
        {
            // Starting at 0 means a comment whose status value is 0 wins only through the
            // later-date tie-break against the tick-0 placeholder, and negative status values are
            // never chosen.
            long maxValue = 0;
            // All three fields share one placeholder instance until each is replaced.
            m_lastDocCmt = m_lastFamCmt = m_highValCmt = new DocumentComment(-1,-1,-1,-1,"",new DateTime(0),new User(-99,""),new DateTime(0),new User(-99,""));
            m_lastDocCmtStat = m_lastFamCmtStat = m_highValCmtStat = "";

            FamilyValue fv = (FamilyValue)m_currentDocument.Values[DownloadParameter.Family];

            foreach (SipPatentMember spm in fv.List.Values)
            {
                // find docCmtDatum for selected Document
                if (spm.DocId == m_currentDocument.DocId)
                {
                    foreach (DocumentComment dc in spm.DocCmtCmtList.Values)
                    {
                        // The strict comparison keeps the first comment found among those with
                        // equal creation dates.
                        if (dc.CrDate > m_lastDocCmt.CrDate)
                        {
                            m_lastDocCmt = dc;
                            m_lastDocCmtStat = spm.DocCmtStatList[dc.StatId].Text;
                        }
                    }
                } // end if
                // Runs for every member, the current document included, so the family's latest
                // comment can be the same as the document's.
                foreach (DocumentComment dc in spm.DocCmtCmtList.Values)
                {
                    // find last comment in fam
                    if (dc.CrDate > m_lastFamCmt.CrDate)
                    {
                        m_lastFamCmt = dc;
                        m_lastFamCmtStat = spm.DocCmtStatList[dc.StatId].Text;
                    }
                    // find comment with highest status
                    if (maxValue < spm.DocCmtStatList[dc.StatId].Value || (maxValue == spm.DocCmtStatList[dc.StatId].Value && m_highValCmt.CrDate < dc.CrDate))
                    {
                        m_highValCmt = dc;
                        m_highValCmtStat = spm.DocCmtStatList[dc.StatId].Text;
                        maxValue = spm.DocCmtStatList[dc.StatId].Value;
                    }
                } // end foreach
            } // end foreach
        }

        /// <summary>
        /// Until SetDocFamHighCmt finds a comment, these give "" for comment and state, the
        /// placeholder user's name and the tick-0 date in yyyy.MM.dd form.
        /// </summary>
        public string LastDocCmtComment
        {
            get { return m_lastDocCmt.Comment; }
        }
        public string LastDocCmtState
        {
            get { return m_lastDocCmtStat; }
        }

        public string LastDocCmtAuthor
        {
            get { return m_lastDocCmt.CrUsr.Name; }
        }

        public string LastDocCmtDate
        {
            get { return m_lastDocCmt.CrDate.ToString("yyyy.MM.dd"); }
        }

        public string lastFamCmtComment
        {
            get { return m_lastFamCmt.Comment; }
        }
        public string lastFamCmtState
        {
            get { return m_lastFamCmtStat; }
        }

        public string lastFamCmtAuthor
        {
            get { return m_lastFamCmt.CrUsr.Name; }
        }

        public string lastFamCmtDate
        {
            get { return m_lastFamCmt.CrDate.ToString("yyyy.MM.dd"); }
        }

        public string highValCmtComment
        {
            get { return m_highValCmt.Comment; }
        }
        public string highValCmtState
        {
            get { return m_highValCmtStat; }
        }

        public string highValCmtAuthor
        {
            get { return m_highValCmt.CrUsr.Name; }
        }

        public string highValCmtDate
        {
            get { return m_highValCmt.CrDate.ToString("yyyy.MM.dd"); }
        }


        /// <summary>
        /// Sorts the non-null members by their default ordering and keeps the first top. Example: 8
        /// members with top 5 set moreCnt to 3, and the loop removes indices 7, 6 and 5. With 3
        /// members moreCnt is -2 and nothing is removed.
        /// </summary>
        public SipPatentMember[] GetFamSorted(int top, ref int moreCnt)
        {
            FamilyValue fv = (FamilyValue)m_currentDocument.Values[DownloadParameter.Family];
            List<SipPatentMember> fam = new List<SipPatentMember>();
            int i = 0;
            foreach (KeyValuePair<long, SipPatentMember> ele in fv.List)
            {
                if (ele.Value != null)
                {
                    fam.Add(ele.Value);
                }
            }
            fam.Sort();
            moreCnt = fam.Count-top;
            if(fam.Count>top)
            {
                // Removing from the end keeps the lower indices valid while deleting.
                for (i = fam.Count; i >= top + 1; i--)
                {
                    fam.RemoveAt(i - 1);
                }
            }
            
            return fam.ToArray();
        }

        /// <summary>
        /// 0 whenever figures were not downloaded by Next.
        /// </summary>
        public int FigureCount
        {
            get
            {
                if (m_imgList == null)
                {
                    return 0;
                }
                return m_imgList.Length;
            }
        }

        /// <summary>
        /// Takes the image from the preloaded figures, else from a downloaded Image value, else
        /// downloads the first available figure page as a 250 thumbnail. Returns "" when none is
        /// found, otherwise the path of a PNG the caller then owns.
        /// </summary>
        public string SaveImageAsTempFileAndReturnFilename(int figureIdx)
        {
            Image srcImage = null;
            // An index past the list, or no list, falls through to the other sources, which ignore
            // the index.
            if (m_imgList != null && figureIdx < m_imgList.Length)
            {
                srcImage = m_imgList[figureIdx];
            }
            else
            {
                // try to download image if image was not exported to word document, e.g. only family member info pictures shall be exported
                // if this wasn't availible, there aren't any images availible for this document
                if (m_currentDocument.Values.ContainsKey(DownloadParameter.Image))
                {
                    ImageValue ifv = (ImageValue)m_currentDocument.Values[DownloadParameter.Image];
                    srcImage = ifv.Image;
                }
                else
                {
                    SipImageDownload.Document doc = new SipImageDownload.Document(m_currentDocument.CC, m_currentDocument.DocNo, m_currentDocument.KD);
                    string errorMsg = "";
                    // This flag is true while nothing has been found. It is cleared on the first
                    // successful page download.
                    bool imgMissing = true;
                    // Pages are tried in order and the loop stops at the first one that downloads.
                    if (doc.CheckAvailable(ref errorMsg))
                    {
                        if (doc.Figure > 0)
                        {
                            for (int i = doc.Figure; i <= doc.GetEndOfSection(doc.Figure); i++)
                            {
                                Image img = null;
                                if (doc.DownloadImage(i, ref img))
                                {
                                    srcImage = IxsaLix.Imaging.Graphics.CreateValidThumbnail(img, 250);
                                    imgMissing = false;
                                    break;
                                }
                            }
                        }
                    }
                    if (imgMissing)
                    {
                        srcImage = null;
                    }
                }
            }

            if (srcImage == null)
            {
                return "";
            }

            string filename = null;
            // GetTempFileName creates a zero-byte file at its name; the PNG is written to that
            // name plus ".png", which is a different file.
            filename = Path.GetTempFileName();
            filename += ".png";

            srcImage.Save(filename, ImageFormat.Png);
            return filename;
        }

        /// <summary>
        /// Must run before the documents are created, since they take m_dp at construction.
        /// </summary>
        protected void SetDownloadParameter()
        {
            m_dp = GetDownloadParameter();
        }

        /// <summary>
        /// Title, Translation, Biblio and Family are always requested; the rest follow
        /// Options.Word. Sets m_downloadImg as a side effect. On an exception the error is reported
        /// and the empty mask 0 is returned, leaving m_downloadImg unchanged.
        /// </summary>
        protected DownloadParameter GetDownloadParameter()
        {
            try
            {
                DownloadParameter fieldMask = 0;
                fieldMask |= DownloadParameter.Title;
                fieldMask |= DownloadParameter.Translation;
                fieldMask |= DownloadParameter.Biblio;
                if (Options.Word.exportFields.Length  > 0)
                {
                    fieldMask |= DownloadParameter.AddFldVal;
                }
                fieldMask |= DownloadParameter.Family;

                // Abstract and Claims are requested together when either one is exported.
                if (Options.Word.ExportAbstract | Options.Word.ExportClaims)
                {
                    fieldMask |= DownloadParameter.Abstract;
                    fieldMask |= DownloadParameter.Claims;
                }
                if (Options.Word.ExportDescription)
                {
                    fieldMask |= DownloadParameter.Description;
                }
                // Image data is requested for both figure and image export, but only figure export
                // sets m_downloadImg.
                if (Options.Word.ExportFigures | Options.Word.ExportImage)
                {
                    fieldMask |= DownloadParameter.Image;
                }
                if (Options.Word.ExportApplicants)
                {
                    fieldMask |= DownloadParameter.Applicant;
                }
                if (Options.Word.ExportInventors)
                {
                    fieldMask |= DownloadParameter.Inventor;
                }
                if (Options.Word.ExportCorporateAbstract)
                {
                    fieldMask |= DownloadParameter.Comment;
                }
                if (Options.Word.ExportDocumentComment)
                {
                    fieldMask |= DownloadParameter.DocCmtStat;
                }
                if (Options.Word.ExportSegment)
                {
                    fieldMask |= DownloadParameter.Segment;
                }
                if (Options.Word.ExportIpc || Options.Word.ExportCpc)
                {
                    fieldMask |= DownloadParameter.IPC;
                }
                m_downloadImg = Options.Word.ExportFigures;
                return fieldMask;
            }
            catch (Exception e)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(e);
                Console.WriteLine(e.Message);
                return 0;
            }
        }

        /// <summary>
        /// Family members that have a non-empty value for the field, in the family list's order; an
        /// empty array when no Family value was downloaded.
        /// </summary>
        public SipPatentMember[] GetMembersWithAddFieldValue(AdditionalField addField)
        {
            List<SipPatentMember> fam = new List<SipPatentMember>();

            if (m_currentDocument.Values.ContainsKey(DownloadParameter.Family))
            {
                FamilyValue fv = (FamilyValue)m_currentDocument.Values[DownloadParameter.Family];

                foreach (KeyValuePair<long, SipPatentMember> ele in fv.List)
                {
                    SipPatentMember spm = null;
                    spm = ele.Value;
                    string addFieldValue = null;
                    addFieldValue = this.GetAddFieldValue(addField, spm);
                    if (!String.IsNullOrEmpty(addFieldValue))
                    {
                        fam.Add(spm);
                    }
                }
            }

            return fam.ToArray();
        }

        /// <summary>
        /// Returns the value of the first entry whose FldId matches, or "" when none matches.
        /// </summary>
        public string GetAddFieldValue(AdditionalField addFld, SipPatentMember pat)
        {
            String value = "";

            foreach (AdditionalFieldData data in pat.AddFldData)
            {
                if (data.FldId == addFld.Id)
                {
                    value = data.Value;
                    break;
                }
            }

            return value;
        }
        


    }
}
