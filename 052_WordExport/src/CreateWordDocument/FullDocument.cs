/*
 * Builds the Open XML body of a Word export from a DataDownload whose records are read one by one
 * through Next(), with the Options.Word flags choosing what gets written. An optional directory
 * section comes first. After that, each record gets its title with an optional link, an info
 * table, and then optional family, additional-field, comment, corporate abstract, abstract and
 * image, claims, description and figure sections. Each record ends with section properties that
 * carry its document number into the header/footer. Images become new ImageParts on the passed
 * MainDocumentPart, so the same part must be the one that receives the returned body.
 */
using System;
using System.Linq;

using Word = DocumentFormat.OpenXml.Wordprocessing;
using A = DocumentFormat.OpenXml.Drawing;
using V = DocumentFormat.OpenXml.Vml;
using O = DocumentFormat.OpenXml.Vml.Office;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Wordprocessing;
using WordExport.CreateWordDocument;
using SipServerComm;
using System.Windows.Forms;
using System.Drawing;
using WordExport;
using System.Drawing.Imaging;
using LngSelect;
// using WordStrings = SIPEmaWordAddIn.Resources.Resource1;
using WordExport.CreateWordDocument;

namespace WordExport.CreateWordDocument
{
    public class FullDocument
    {
        /// <summary>
        /// Per-instance number for image relationship ids: the first image gets "rIdP6", then
        /// "rIdP7" and so on. A new FullDocument instance starts again at 6.
        /// </summary>
        private int m_picId = 6;
        /// <summary>
        /// Shared by all instances because they are static; GetFullDocument sets both back to their
        /// start values on every call, so each export counts from the same point.
        /// </summary>
        protected static int m_linkId = 0;
        protected static int m_directoryId = 1;

        /// <summary>
        /// Appends every section to one Body in a fixed order and returns it. Paging depends on the
        /// local pagebreak flag, and family numbering depends on docNr carried across records.
        /// </summary>
        public Word.Body GetFullDocument(DataDownload dsRead, MainDocumentPart mdp)
        {
            #region Variable initilization
            Word.Body body = new Word.Body { };
            HeaderFooter hF = new HeaderFooter();
            Tables table = new Tables();
            PDFLink link = new PDFLink();
            Paragraphs para = new Paragraphs();
            Highlighting hl = new Highlighting();
            Directory dir = new Directory();
            string[] paraNoSpace;
            // Stays false only when no directory was written, so the first record then follows the
            // template break or the document start with no extra page break.
            bool pagebreak = false;
            int docNr = 0;
            m_linkId = 0;
            m_directoryId = 1; //1 - begins on 1. page so zero will be on cover page
            #endregion

            #region Header

            // The directory and its own section are written only when directory export is on and
            // either a directory is requested or no template path is set.
            if (Options.Word.ExportDirectory)
            {
                if (Options.Word.CreateDirectory || Options.Word.TemplatePath == "")
                {
                    body.Append(dir.CreateDirectory(dsRead.PatentTitle()));
                    // With a template, its header references are removed from the main part before
                    // this section adds its own header/footer.
                    if (Options.Word.TemplatePath != "") { hF.DeleteHeaderReferences(mdp); }
                    body.Append(new ParagraphProperties(
                        hF.SectionHeaderFooter(LngSelect.LocalisationDb.GetLng(320), "Creation Date: " + DateTime.Now.ToShortDateString() + " - " + Options.Word.Name,mdp)));
                    pagebreak = true; //the first document starts on a new page after the directory
                }
            }
            #endregion

            #region Break
            // Runs whenever no directory is requested, whether or not directory export is on; with
            // a template, the records then begin after the template's first page.
            if (!Options.Word.CreateDirectory)
            {
                if (Options.Word.TemplatePath != "")//break after first page of template 
                {
                    body.Append(BreakPage());
                }
            }
            #endregion

            // Each pass writes one complete record and closes it with its own section properties,
            // so every record is a separate section.
            while (dsRead.Next()) //goes through all records
            {
                if (pagebreak) { body.Append(BreakPage()); }
                pagebreak = true; //page break for every document(does not include 1st break)

                #region ISR
                //custom text + link 
                body.Append(para.FillHeader(dsRead.DocNo + " - " + dsRead.Title, Options.Word.ExportLink, dsRead.GetDocumentLink(), mdp));
                body.Append(BreakLine());

                //first table
                body.Append(table.DocInf(dsRead, mdp, link, docNr)); //adds link

                #endregion

                #region Family
                // docNr is incremented after DocInf used it and before ZenvaTec, which takes
                // it by ref and may advance it further for each member, so numbering continues
                // across documents.
                docNr++;
                if (Options.Word.ExportFamily)
                {
                    body.Append(BreakLine());
                    //title
                    body.Append(para.UnderHeader(WordStrings.ZenvaTec, ""));
                    //table
                    body.Append(table.ZenvaTec(dsRead, mdp, link, ref docNr)); //adds link + increments docNr if member
                }
                #endregion

                #region Custom Data
                // For each configured additional field, only members that have a value are listed,
                // under the field name. A field with no such members adds nothing, not even a
                // spacer.
                foreach (AdditionalField AdFi in Options.Word.exportFields)
                {

                    SipPatentMember[] membersWithValue = dsRead.GetMembersWithAddFieldValue(AdFi);
                    if (membersWithValue.Length > 0)
                    {
                        body.Append(BreakLine());
                        body.Append(para.ParaNormalText(AdFi.Name, false, true));
                        foreach (SipPatentMember Mitglied in membersWithValue)
                        {
                            // Picks the tab count so values line up after member codes of
                            // different lengths. For example, "EP"+"1234567"+"A1" has 11
                            // characters and gets two tabs, while "WO"+"2010123456"+"A1" has 14
                            // and gets one.
                            if (Mitglied.CC.Length + Mitglied.DocNo.Length + Mitglied.KD.Length < 13)
                            {
                                body.Append(para.ParaNormalText((Mitglied.CC + Mitglied.DocNo + Mitglied.KD + "\t\t " + dsRead.GetAddFieldValue(AdFi, Mitglied)), false, false));
                            }
                            else
                            {
                                body.Append(para.ParaNormalText((Mitglied.CC + Mitglied.DocNo + Mitglied.KD + "\t " + dsRead.GetAddFieldValue(AdFi, Mitglied)), false, false));
                            }
                        }
                    }
                }
                #endregion

                #region Comments
                DocumentComment[] AllCmts;
                // cmtWritten is false for the first comment table written and true afterwards.
                // table.Comments receives it, so only the first selected comment is treated
                // differently.
                bool cmtWritten = false;

                if (Options.Word.ExportDocumentComment)
                {
                    AllCmts = dsRead.Comments;
                    cmtWritten = false;

                    if (AllCmts.Length > 0)
                    {
                        body.Append(BreakLine());
                        //title
                        body.Append(para.UnderHeader(WordStrings.Comments, ""));
                        // Called once before the filter loop; the last-document, last-family and
                        // high-value comment properties compared below are read after this call.
                        dsRead.SetDocFamHighCmt();

                        foreach (DocumentComment cmt in AllCmts)
                        {

                            // A comment is written if its state info is in CmtState, or if
                            // LastDocCmt is on and its text equals any one of the three selected
                            // comment texts. The match is on text, so another comment with
                            // identical text is also written.
                            if (Options.Word.CmtState.Contains(dsRead.GetCommentInfo(cmt)) || (Options.Word.LastDocCmt && cmt.Comment == dsRead.LastDocCmtComment)
                                || (Options.Word.LastDocCmt && cmt.Comment == dsRead.lastFamCmtComment)
                                || (Options.Word.LastDocCmt && cmt.Comment == dsRead.highValCmtComment))
                            {
                                body.Append(table.Comments(dsRead, cmt, cmtWritten));
                                cmtWritten = true;
                            }

                        }
                    }
                }
                #endregion

                #region Corp Abstract
                // Uses the non-short-circuit &, so HasCorporateAbstract is read even when the
                // option is off.
                if (Options.Word.ExportCorporateAbstract & dsRead.HasCorporateAbstract)
                {
                    body.Append(BreakLine());

                    body.Append(para.UnderHeader(WordStrings.CorporateAbstract, " - " + dsRead.CorporateAbstractLastMod.ToShortDateString()));

                    // Lines are split on "\n" here. An empty piece from consecutive newlines
                    // becomes a spacer paragraph, for example "a\n\nb" gives text, spacer, text.
                    paraNoSpace = System.Text.RegularExpressions.Regex.Split(dsRead.CorporateAbstract, "\n");
                    if (Options.Word.EnableHighlighting)
                    {
                        foreach (string s in paraNoSpace)
                        {
                            if (s == "")
                            {
                                body.Append(BreakLine());
                            }
                            else { body.Append(hl.ParaHighlighting(s)); }
                        }
                    }
                    else
                    {
                        foreach (string s in paraNoSpace)
                        {
                            if (s == "")
                            {
                                body.Append(BreakLine());
                            }
                            else { body.Append(para.ParaNormalText(s, false, false)); }
                        }
                    }
                }
                #endregion

                #region Abstract
                if (Options.Word.ExportAbstract && dsRead.Abstract != null)
                {
                    body.Append(BreakLine());
                    //with an abstract image the abstract is written together with the image below
                    if (!Options.Word.ExportImage || string.IsNullOrEmpty(dsRead.SaveImageAsTempFileAndReturnFilename(dsRead.FigureCount)))
                    {
                        body.Append(para.UnderHeader(WordStrings.Abstract, dsRead.Abstract[0]));

                        // The abstract body is split on "\r\n", unlike the corporate abstract,
                        // claims and description, which split on "\n".
                        paraNoSpace = System.Text.RegularExpressions.Regex.Split(dsRead.Abstract[1], "\r\n");
                        if (Options.Word.EnableHighlighting)
                        {
                            foreach (string s in paraNoSpace)
                            {
                                if (s == "")
                                {
                                    body.Append(BreakLine());
                                }
                                else { body.Append(hl.ParaHighlighting(s)); }
                            }
                        }
                        else
                        {
                            foreach (string s in paraNoSpace)
                            {
                                if (s == "")
                                {
                                    body.Append(BreakLine());
                                }
                                else { body.Append(para.ParaNormalText(s, false, false)); }
                            }
                        }
                    }
                }
                #endregion

                #region Abstract & Image
                if (Options.Word.ExportImage)
                {
                    // The image index passed is FigureCount itself, while the figures loop below
                    // uses 0 to FigureCount-1.
                    string tmpFile = dsRead.SaveImageAsTempFileAndReturnFilename(dsRead.FigureCount);
                    if (!string.IsNullOrEmpty(tmpFile))
                    {
                        if (!(Options.Word.ExportAbstract) || dsRead.Abstract == null)
                        {
                            // Without an abstract to place beside it, the image goes in alone with
                            // empty text.
                            body.Append(ImageSettings(tmpFile, mdp, "", true));
                        }
                        else
                        {
                            // The first non-empty abstract line is handed to ImageSettings as the
                            // picture's text instead of becoming its own paragraph, so that line
                            // bypasses the highlighting path. Later lines are written normally.
                            bool picureInsert = true;

                            body.Append(para.UnderHeader(WordStrings.Abstract, dsRead.Abstract[0]));

                            paraNoSpace = System.Text.RegularExpressions.Regex.Split(dsRead.Abstract[1], "\r\n");
                            if (Options.Word.EnableHighlighting)
                            {
                                foreach (string s in paraNoSpace)
                                {
                                    if (s == "") { body.Append(BreakLine()); }
                                    else if (picureInsert)
                                    {
                                        body.Append(ImageSettings(tmpFile, mdp, s, true));
                                        picureInsert = false;
                                    }
                                    else { body.Append(hl.ParaHighlighting(s)); }
                                }
                            }
                            else
                            {
                                foreach (string s in paraNoSpace)
                                {
                                    if (s == "") { body.Append(BreakLine()); }
                                    else if (picureInsert)
                                    {
                                        body.Append(ImageSettings(tmpFile, mdp, s, true));
                                        picureInsert = false;
                                    }
                                    else { body.Append(para.ParaNormalText(s, false, false)); }
                                }
                            }
                        }
                    }
                }
                #endregion

                #region Claims
                // The claims section needs a non-empty Claim[1]; Claim[0] is shown as the
                // heading's subtitle.
                if (Options.Word.ExportClaims && dsRead.Claim[1] != "")
                {
                    body.Append(BreakLine());
                    //title
                    body.Append(para.UnderHeader(WordStrings.Claim, dsRead.Claim[0]));

                    paraNoSpace = System.Text.RegularExpressions.Regex.Split(dsRead.Claim[1], "\n");
                    if (Options.Word.EnableHighlighting)
                    {
                        foreach (string s in paraNoSpace)
                        {
                            if (s == "") { body.Append(BreakLine()); }
                            else { body.Append(hl.ParaHighlighting(s)); }
                        }
                    }
                    else
                    {
                        foreach (string s in paraNoSpace)
                        {
                            if (s == "") { body.Append(BreakLine()); }
                            else { body.Append(para.ParaNormalText(s, false, false)); }
                        }
                    }
                }
                #endregion

                #region Description
                // Same pattern as claims: Description[0] is the subtitle, and Description[1] is
                // split into lines with empty lines turned into spacers.
                if (Options.Word.ExportDescription && dsRead.Description[1] != "")
                {
                    body.Append(BreakLine());
                    //title
                    body.Append(para.UnderHeader(WordStrings.Description, dsRead.Description[0]));
                    paraNoSpace = System.Text.RegularExpressions.Regex.Split(dsRead.Description[1], "\n");
                    if (Options.Word.EnableHighlighting)
                    {
                        foreach (string s in paraNoSpace)
                        {
                            if (s == "") { body.Append(BreakLine()); }
                            else { body.Append(hl.ParaHighlighting(s)); }
                        }
                    }
                    else
                    {
                        foreach (string s in paraNoSpace)
                        {
                            if (s == "") { body.Append(BreakLine()); }
                            else { body.Append(para.ParaNormalText(s, false, false)); }
                        }
                    }
                }
                #endregion

                #region Figures
                if (Options.Word.ExportFigures)
                {
                    // The page break and heading are added only when there is at least one figure;
                    // with zero figures the loop below also does nothing.
                    if (dsRead.FigureCount != 0)
                    {
                        body.Append(BreakPage());
                        body.Append(para.UnderHeader(WordStrings.Image, ""));
                    }
                    string FileName = null;
                    for (int i = 1; i <= dsRead.FigureCount; i++)
                    {
                        // Figure numbers run from 1 but the data index is zero-based: figure 1
                        // reads index 0.
                        FileName = dsRead.SaveImageAsTempFileAndReturnFilename(i - 1);
                        if (!string.IsNullOrEmpty(FileName))
                        {
                            body.Append(ImageSettings(FileName, mdp));
                            // The temp file is deleted only after ImageSettings has handed its
                            // path to both Pictures calls.
                            System.IO.File.Delete(FileName);
                        }
                    }
                }
                #endregion

                #region Footer
                // The first text is always the record's document number. The second text is empty
                // only when directory export is on and either no template is set or CreateHeader
                // is on. In every other case it is "Creation Date: " with the short date in the
                // current culture, followed by Options.Word.Name.
                if (Options.Word.ExportDirectory)
                {
                    if ((Options.Word.TemplatePath == "" || Options.Word.CreateHeader))
                    {
                        body.Append(new ParagraphProperties(
                        hF.SectionHeaderFooter(dsRead.DocNo, "", mdp)));
                    }
                    else
                    {
                        body.Append(new ParagraphProperties(
                    hF.SectionHeaderFooter(dsRead.DocNo, "Creation Date: " + DateTime.Now.ToShortDateString() + " - " + Options.Word.Name, mdp)));
                    }
                }
                else
                {
                    body.Append(new ParagraphProperties(
                    hF.SectionHeaderFooter(dsRead.DocNo, "Creation Date: " + DateTime.Now.ToShortDateString() + " - " + Options.Word.Name, mdp)));
                }
                #endregion
            }

            return body;
        }

        #region Page/Line Break
        /// <summary>
        /// A paragraph that holds only a page-type break, so the content after it starts on a new
        /// page.
        /// </summary>
        private Word.Paragraph BreakPage()//page break
        {
            return new Word.Paragraph(new Word.Run(new Word.Break() { Type = Word.BreakValues.Page }));
        }
        /// <summary>
        /// An empty paragraph used as a vertical spacer between sections and for blank text lines.
        /// </summary>
        private Word.Paragraph BreakLine()//linebreak
        {
            Paragraph para = new Paragraph();
            ParagraphProperties pProp = new ParagraphProperties();
            //set spacing to 0 pt so line break is smaller (default: 10 pt)
            SpacingBetweenLines s1_spacing = new SpacingBetweenLines() { After = "0", Line = "276", LineRule = LineSpacingRuleValues.Auto };
            pProp.Append(s1_spacing);
            para.Append(pProp);
            return para;
        }
        #endregion
        #region Image
        /// <summary>
        /// Adds an ImagePart whose relationship id is "rIdP" followed by the counter.
        /// GenerateImagePart fills width and height by ref, and GenerateMainDocumentPart builds the
        /// picture paragraph from those sizes and the same counter value. The counter is raised
        /// only afterwards, so both calls share one id and the next image gets a new one.
        /// </summary>
        private Word.Paragraph ImageSettings(string imageFilePath, MainDocumentPart mdp, string text = null, bool abstPic = false)
        {
            Paragraph paragraphPicture = new Paragraph();
            Pictures pictures = new Pictures();
            long width = 0;
            long height = 0;
            // The part is always declared as "image/jpg", whatever the file is.
            ImagePart imagePart = mdp.AddNewPart<ImagePart>("image/jpg", "rIdP" + m_picId.ToString());
            // The abstPic flag is passed on only to the image part step, not to the paragraph
            // step.
            pictures.GenerateImagePart(imagePart, imageFilePath, ref width, ref height, abstPic);
            paragraphPicture = pictures.GenerateMainDocumentPart(imageFilePath, width, height, m_picId, text);
            m_picId++;
            return paragraphPicture;
        }

        #endregion

    }
}
