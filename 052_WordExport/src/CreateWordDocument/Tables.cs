/*
 * Builds Open XML Word tables for a document export: a details table (publication, application,
 * priority, legal status, applicants, inventors and classifications), a table of family members,
 * and a table for one comment. The three public builders read values from a DocData object and use
 * Options.Word flags to choose which rows and columns to add. They pass every cell to shared
 * helpers that set the width in Dxa (twentieths of a point), the line spacing and the vertical
 * alignment. GridRow makes single-cell rows that span several grid columns, used both as
 * fixed-height spacers between sections and for free comment text. Link cells go through PDFLink
 * with an id from the caller, and the family builder advances that id once per member row.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Security.Cryptography;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using System.Xml.XPath;
using DocumentFormat.OpenXml.Math;
using IPCSelect;
using DocumentFormat.OpenXml.Drawing.Wordprocessing;
using Word = DocumentFormat.OpenXml.Wordprocessing;
// using WordStrings = ComControls.WordStrings;
using SipImage = System.Drawing.Imaging;
using Pic = DocumentFormat.OpenXml.Drawing.Pictures;
using DocData = WordExport.DataDownload;
using SipComm = SipServerComm;

namespace WordExport.CreateWordDocument
{
    /// <summary>
    /// Has no fields, so every builder call starts from new elements and returns a table for the
    /// caller to insert into the document.
    /// </summary>
    public class Tables
    {
        #region Document Information Table
        /// <summary>
        /// Rows are appended in a fixed order: publication, application and priority, then legal
        /// status, applicants, inventors and classifications. Each of the last four groups is
        /// preceded by an 80-twip spacer row. The id is taken by value and is not advanced here,
        /// unlike in ZenvaTec.
        /// </summary>
        public Word.Table DocInf(DocData dsRead, MainDocumentPart mdp, PDFLink pdfLink, int id)
        {

            Word.Table table = new Word.Table();
            // Only this table gets position properties; the family and comment tables are built
            // without TableProperties.
            table.AppendChild<Word.TableProperties>(TableProps());

            long marginHeight;
            long tblCeLWidth;
            int valueWidth;


            // The margin rows are 80 twips high.
            marginHeight = 80;
            // Label column width in twips; 2369 plus the 6939 value cell gives 9308, close to the
            // 9298 that the spacer rows span.
            tblCeLWidth = 2369;

            // valueWidth is the width of the value column. With a PDF link the value cell shrinks to
            // 3683 so that it plus the 3116 link cell gives 6799, close to the 6939 used without a
            // link. Change 3683 and 3116 together.
            valueWidth = 6939;

            // When the flag is on, every value cell below uses 3683, including rows that have no
            // link cell after them.
            if (Options.Word.PDFLink)
            {
                valueWidth = 3683;
            }
            else
            {
                valueWidth = 6939;
            }

            // Left null when the matching export flag is off; the blocks that loop over them test
            // the same flags first.
            string[] appls = null;
            string[] inv = null;

            if (Options.Word.ExportApplicants) { appls = dsRead.Applicants; }
            if (Options.Word.ExportInventors) { inv = dsRead.Inventors; }


            if (Options.Word.ExportDocNo)
            {
                if (Options.Word.PDFLink)
                {
                    // Three cells: the label, the number with its date, and a 3116-wide cell whose
                    // link image TblCellLink creates from this id and the document's CC, No and
                    // KD.
                    table.Append(
                        new Word.TableRow( /* Link instead of two cells for doc no */
                            TblCell(WordStrings.PubNoDate, tblCeLWidth, true, true),
                            TblCell(dsRead.CCDocNoKD + " (" + dsRead.Published.ToShortDateString() + ") ", valueWidth),
                            TblCellLink("", 3116, mdp, pdfLink, id, dsRead.CC, dsRead.No, dsRead.KD)
                            )
                        );
                }
                else
                {
                    table.Append(
                        new Word.TableRow(
                            TblCell(WordStrings.PubNoDate, tblCeLWidth, true),
                            TblCell(dsRead.CCDocNoKD + " (" + dsRead.Published.ToShortDateString() + ")", valueWidth)
                            )
                        );
                }
            }

            if (Options.Word.ExportApplNo)
            {
                // ToShortDateString uses the current culture, so the date text follows the
                // machine's regional setting.
                table.Append(
                    new Word.TableRow(
                        TblCell(WordStrings.AppNoDate, tblCeLWidth, true),
                        TblCell(dsRead.ApplicationNo + " (" + dsRead.Filed.ToShortDateString() + ")", valueWidth)
                        )
                    );
            }
            if (Options.Word.ExportPriority)
            {
                table.Append(
                        new Word.TableRow(
                            TblCell(WordStrings.PrioNoDate, tblCeLWidth, true),
                            TblCell(dsRead.PrioNo + " (" + dsRead.PrioDate.ToShortDateString() + ")", valueWidth)
                            )
                        );
            }
            if (Options.Word.ExportLegalStatus)
            {
                // Spacer: one empty cell spanning both columns, 80 twips high, separating the
                // legal-status group from the rows above.
                table.Append( /* Margin table */
                        GridRow("", 2, 9298, (int)marginHeight)
                        );
                table.Append(
                        new Word.TableRow( 
                            TblCell(WordStrings.LegalStatus, tblCeLWidth, true),
                            TblCell(dsRead.LegalStatus, valueWidth)
                            )
                        );
                // An opposition date of "-" means there is none, so the row is left out.
                if (dsRead.OppositionDate != "-")
                {
                    table.Append(
                        new Word.TableRow( 
                            TblCell(WordStrings.OppositionDate, tblCeLWidth, true),
                            TblCell(dsRead.OppositionDate, valueWidth)
                            )
                        );
                }
            }
            // Only the first row carries a label, because header and plural are cleared after the
            // first pass. Three applicants, for example, give the plural label on row one and two
            // rows with an empty label cell below it.
            if (Options.Word.ExportApplicants)
            {
                string header;
                string plural;

                plural = WordStrings.ApplicantPlural;
                header = WordStrings.Applicant;

                table.Append( /* Margin table */
                            GridRow("", 2, 9298, (int)marginHeight)
                    );
                foreach (string appl in appls)
                {
                    // Decides between the plural and the singular label; only the first row is
                    // affected, since the later labels are already empty.
                    if (appls.Count() > 1)
                    {
                        table.Append(
                            new Word.TableRow( 
                                TblCell(plural, tblCeLWidth, true),
                                TblCell(appl, valueWidth)
                                )
                            );
                    }
                    else
                    {
                        table.Append(
                            new Word.TableRow( 
                                TblCell(header, tblCeLWidth, true),
                                TblCell(appl, valueWidth)
                            )
                        );
                    }
                    header = "";
                    plural = "";
                }

                // An empty list still yields one row with the singular label and a dash, so the
                // group does not vanish after its spacer has been added.
                if (appls.Count() == 0)
                    table.Append(
                        new Word.TableRow( 
                            TblCell(WordStrings.Applicant, tblCeLWidth, true),
                            TblCell("-", valueWidth)
                        )
                    );
            }
            // Same labelling scheme as for applicants: singular or plural label on the first row
            // only, and a dash row when the list is empty.
            if (Options.Word.ExportInventors)
            {
                string sHeader;
                string sPlural;

                sPlural = WordStrings.InventorPlural;
                sHeader = WordStrings.Inventor;

                table.Append( /* Margin table */
                            GridRow("", 2, 9298, (int)marginHeight)
                    );
                foreach (string inventor in inv)
                {
                    if (inv.Count() > 1)
                    {
                        table.Append(
                            new Word.TableRow( 
                                TblCell(sPlural, tblCeLWidth, true),
                                TblCell(inventor, valueWidth)
                                )
                            );
                    }
                    else
                    {
                        table.Append(
                            new Word.TableRow( 
                                TblCell(sHeader, tblCeLWidth, true),
                                TblCell(inventor, valueWidth)
                            )
                        );
                    }
                    sHeader = "";
                    sPlural = "";
                }
                if (inv.Count() == 0)
                {
                    table.Append(
                        new Word.TableRow( 
                            TblCell(WordStrings.Inventor, tblCeLWidth, true),
                            TblCell("-", valueWidth)
                        )
                    );
                }
            }
            // Builds one paragraph per scheme by appending runs, then turns each non-empty
            // paragraph into a row. The spacer row is added even if neither paragraph ends up with
            // text.
            if (Options.Word.ExportIpc || Options.Word.ExportCpc)
            {
                string cpcSymbol = "";
                string ipcSymbol = "";

                // These flags mark the first item of each list. The first item is preceded by an
                // empty separator run and each later one by ", ", so keys A, B, C give the runs
                // "", A, ", ", B, ", ", C.
                bool checkIpc = true;
                bool checkCpc = true;

                Hyperlinks hyperLinks = new Hyperlinks();
                Word.Paragraph para_IPC = new Word.Paragraph();
                Word.Paragraph para_CPC = new Word.Paragraph();
                
                Paragraphs paragraphS = new Paragraphs();

                table.Append( /* Margin table */
                            GridRow("", 2, 9298, (int)marginHeight)
                    );

                // dsRead.IPC holds both kinds of item; one pass sorts them into the two paragraphs
                // while keeping their order.
                foreach (IPCItem ipc in dsRead.IPC)
                {
                    // Any item whose type is not CPC is treated as IPC. IPC keys become hyperlinks
                    // when links are exported and an EN link exists, and plain text otherwise. CPC
                    // keys are always plain text.
                    if (ipc.Type != IPCItemType.CPC && Options.Word.ExportIpc)
                    {
                        if (!checkIpc)
                        {
                            ipcSymbol = ", "; /* comma separator */
                        }
                        else
                        {
                            checkIpc = false;
                        }

                        para_IPC.Append(paragraphS.RunNormalText(ipcSymbol));

                        if (Options.Word.ExportLink)
                        {
                            if (ipc.GetLink("EN") != "")
                            {
                                para_IPC.Append(hyperLinks.GetHyperlink(ipc.GetKey(), ipc.GetLink("EN"), mdp));
                            }
                            else
                            {
                                para_IPC.Append(
                                        paragraphS.RunNormalText(ipc.GetKey())
                                    );
                            }
                        }
                        else
                        {
                            para_IPC.Append(
                                    paragraphS.RunNormalText(ipc.GetKey())
                                );
                        }

                    }
                    else if (ipc.Type == IPCItemType.CPC && Options.Word.ExportCpc)
                    {
                        if (!checkCpc)
                        {
                            cpcSymbol = ", "; /* comma separator */
                        }
                        else
                        {
                            checkCpc = false;
                        }

                        para_CPC.Append(paragraphS.RunNormalText(cpcSymbol));
                        para_CPC.Append(paragraphS.RunNormalText(ipc.GetKey()));
                    }
                }

                // InnerText joins the text of all runs, so a paragraph holding only empty
                // separator runs counts as empty and its row is skipped.
                if (para_IPC.InnerText != "")
                {
                    table.Append(
                            new Word.TableRow(
                                TblCell(WordStrings.IPC, tblCeLWidth, true),
                                IPCCPCTableCell(para_IPC, valueWidth)
                            )
                        );
                }

                if(para_CPC.InnerText != "")
                {
                    table.Append(
                            new Word.TableRow(
                                TblCell(WordStrings.CPC, tblCeLWidth, true),   
                                IPCCPCTableCell(para_CPC, valueWidth)
                            )
                        );
                }
            }
            return table;
        }
        #endregion

        #region  Patent Family Table
        /// <summary>
        /// Adds a header row and a 100-twip spacer only when there are members, then one row per
        /// member, and finally a row for the members left out. id is passed by ref and incremented
        /// per member in the PDF-link layout, so the caller continues numbering after this table.
        /// </summary>
        public Word.Table ZenvaTec(DocData dsRead, MainDocumentPart mdp, PDFLink pdfLink, ref int id)
        {
            Word.Table table = new Word.Table();

            long marginHeight = 100;
            // Column widths are derived from this base. With PDF links they are 2900 + 2000 + 2000
            // + 1600 + 1000 = 9500; without, 2900 + 2200 × 3 = 9500, which matches the spacer
            // width.
            long tblCeLWidth = 2200; /* 38 symbols */
            int moreMemberCount = 0;

            // moreMemberCount is filled through the ref argument, and a positive value adds the
            // trailing "more" row.
            SipComm.SipPatentMember[] members = dsRead.GetFamSorted(Options.Word.MaxPatFamCnt, ref moreMemberCount);

            if (Options.Word.PDFLink)
            {
                if (members.Length > 0)
                {
                    table.Append(
                            new Word.TableRow(
                                TblCell(WordStrings.PubNo, (tblCeLWidth + 700), true),
                                TblCell(WordStrings.PubDate, (tblCeLWidth - 200), true),
                                TblCell(WordStrings.FilingDate, (tblCeLWidth - 200), true),
                                TblCell(WordStrings.LegalStatusFamily, (tblCeLWidth - 600), true),
                                TblCell(WordStrings.PDFLink, (tblCeLWidth - 1200), true)
                            )
                        );

                    table.Append(/* Margin table */
                        GridRow("", 5, 9500, (int)marginHeight)
                        );
                }

                foreach (SipComm.SipPatentMember pat in members)
                {
                    table.Append(
                            new Word.TableRow(
                                TblCell(pat.FullName, (tblCeLWidth + 700), false),
                                TblCell(pat.Published.ToShortDateString(), (tblCeLWidth - 200), false),
                                TblCell(pat.Filed.ToShortDateString(), (tblCeLWidth - 200), false),
                                TblCell(pat.LegalStatus.ToString(), (tblCeLWidth - 600), false),
                                TblCellLink("", (tblCeLWidth - 1200), mdp, pdfLink, id, pat.CC, pat.DocNo, pat.KD)
                            )
                        );

                    // Advanced after each member so that the next link image is created with a
                    // different id.
                    id++;
                }
            }
            else
            {
                if (members.Length > 0)
                {
                    // Four columns without the link column; the spacer spans 4 grid columns.
                    table.Append(
                            new Word.TableRow(
                                TblCell(WordStrings.PubNo, (tblCeLWidth + 700), true),
                                TblCell(WordStrings.PubDate, tblCeLWidth, true),
                                TblCell(WordStrings.FilingDate, tblCeLWidth, true),
                                TblCell(WordStrings.LegalStatusFamily, tblCeLWidth, true)
                            )
                        );

                    table.Append(/* Margin table */
                        GridRow("", 4, 9500, (int)marginHeight)
                        );
                }

                foreach (SipComm.SipPatentMember pat in members)
                {
                    table.Append(
                            new Word.TableRow(
                                TblCell(pat.FullName, (tblCeLWidth + 700), false),
                                TblCell(pat.Published.ToShortDateString(), tblCeLWidth, false),
                                TblCell(pat.Filed.ToShortDateString(), tblCeLWidth, false),
                                TblCell(pat.LegalStatus.ToString(), tblCeLWidth, false)
                            )
                        );
                }
            }

            // The trailing row has a single 2200-wide cell. It holds a hyperlink to
            // dsRead.GetDocumentLink() when links are exported and plain text otherwise, with
            // WordStrings.More formatting the count.
            if (moreMemberCount > 0)
            {
                if (Options.Word.ExportLink)
                {
                    Hyperlinks hyperLink = new Hyperlinks();
                    Word.Paragraph para_More = new Word.Paragraph();


                    para_More.Append(hyperLink.GetHyperlink(WordStrings.More(moreMemberCount), dsRead.GetDocumentLink(),
                                        mdp));

                    table.Append(
                            new Word.TableRow(
                                IPCCPCTableCell(para_More, tblCeLWidth)
                            )
                        );
                }
                else
                {
                    table.Append(
                            new Word.TableRow(
                                TblCell(WordStrings.More(moreMemberCount), tblCeLWidth, false, false)
                                )
                            );
                }
            }
            return table;
        }
        #endregion

        #region Comments Table
        /// <summary>
        /// Builds a small table for one comment: an optional 150-twip spacer, a four-cell info row,
        /// an 80-twip spacer, then the comment text in a spanning row. That last row has no fixed
        /// height, so it grows with the text.
        /// </summary>
        public Word.Table Comments(DocData dsRead, SipComm.DocumentComment comment, bool isSpaceNeeded)
        {
            Word.Table table = new Word.Table();

            long tableWidth = 9215;
            // Integer division gives 9215 / 4 = 2303; the cells then get 2303, 1303, 2803 and
            // 2803, which sum to 9212.
            long tblCeLWidth = tableWidth / 4;



            if (isSpaceNeeded)
            {
                table.Append(   /* Margin table */
                            GridRow("", 4, tableWidth, 150)
                        );
            }

            // Info row: the document number (CC, DocNo and KD joined by spaces), the creation
            // date, the creator's first and last name, and the text from dsRead.GetCommentInfo.
            table.Append(
                    new Word.TableRow(
                        TblCell(comment.CC + " " + comment.DocNo + " " + comment.KD, tblCeLWidth),
                        TblCell(comment.CrDate.ToShortDateString(), tblCeLWidth - 1000),
                        TblCell(comment.CrUsr.PreName + " " + comment.CrUsr.SurName, tblCeLWidth + 500),
                        TblCell(dsRead.GetCommentInfo(comment), tblCeLWidth + 500)
                    )
                );

            table.Append(   /* Margin table */
                        GridRow("", 4, tableWidth, 80)
                    );

            // With LastDocCmt on, the text is checked against dsRead's last-document comment, then
            // the last-family comment, then the high-value comment. The first one equal to this
            // comment's text is written; otherwise the comment's own text is used.
            if(Options.Word.LastDocCmt && comment.Comment == dsRead.LastDocCmtComment) /* Last comment of doc */
            {
                table.Append(
                        GridRow(dsRead.LastDocCmtComment, 5, tableWidth, 0)
                    );
            }
            else if (Options.Word.LastDocCmt && comment.Comment == dsRead.lastFamCmtComment) /* Last comment of family */
            {
                table.Append(
                        GridRow(dsRead.lastFamCmtComment, 5, tableWidth, 0)
                    );
            }
            else if (Options.Word.LastDocCmt && comment.Comment == dsRead.highValCmtComment) /* High value comment */
            {
                table.Append(
                        GridRow(dsRead.highValCmtComment, 5, tableWidth, 0)
                    );
            }
            else
            {
                table.Append(
                        GridRow(comment.Comment, 5, tableWidth, 0)
                    );
            }

            return table;
        }
        #endregion

        #region Default TableRow GridSpan Class
        /// <summary>
        /// Returns a row with one cell spanning cellsQuantity grid columns at cellsWidth twips. A
        /// rowHeight of 0 leaves the height unset so the row grows with txt; any other value fixes
        /// the height exactly, which is how the empty spacer rows are made.
        /// </summary>
        Word.TableRow GridRow(string txt, int cellsQuantity, long cellsWidth, int rowHeight) /* Margin row */
        {
            Paragraphs paragraphs = new Paragraphs();

            Word.TableRow tableRow = new Word.TableRow();

            Word.TableCell tableCell = new Word.TableCell();
            Word.TableCellProperties properties = new Word.TableCellProperties();
            Word.TableCellWidth tableCelWidth = new Word.TableCellWidth() { Width = cellsWidth.ToString(), /* Margin values */
                                                                                Type = Word.TableWidthUnitValues.Dxa };
            Word.GridSpan gridSpan = new Word.GridSpan() { Val = cellsQuantity };

            properties.Append(tableCelWidth); properties.Append(gridSpan);
            tableCell.Append(properties, paragraphs.ParaNormalText(txt));

            /* Height of row (paragraph) */
            if (rowHeight != 0)
                tableRow.Append(RowPropsHeight(rowHeight));

            // The row properties are appended before the cell because that element must come
            // before the cells inside a row.
            tableRow.Append(tableCell);

            return tableRow;
        }
        #endregion

        #region IPC/CPC Table cell
        /// <summary>
        /// Wraps a paragraph built by the caller, which may hold hyperlinks and runs, in a cell.
        /// The paragraph is appended as it is, so it must not already belong to another element, or
        /// the SDK throws.
        /// </summary>
        private Word.TableCell IPCCPCTableCell(Word.Paragraph para, long cellWidth)
        {
            Word.TableCell tblCell = new Word.TableCell();

            Word.ParagraphProperties para_props = new Word.ParagraphProperties();
                // With the Auto rule, Line is measured in 240ths of a line, so 276 / 240 gives
                // 1.15 line spacing, with no space after the paragraph.
                Word.SpacingBetweenLines spacing = new Word.SpacingBetweenLines()
                {
                    After = "0",
                    Line = "276",
                    LineRule = Word.LineSpacingRuleValues.Auto
                };
            para_props.Append(spacing);

            tblCell.Append(para_props);

            tblCell.Append(CellPropsWidth(cellWidth),
                    para /* pass hyperlink */
                );


            return tblCell;
        }
        #endregion

        #region  Link Table cell
        /// <summary>
        /// The cell content comes from pdfLink.CreateMyPng. It receives the text, the main part,
        /// the id and an image file name, plus a target address with cc, docNo and kd appended as
        /// query values.
        /// </summary>
        private Word.TableCell TblCellLink(string txt, long cellWidth, MainDocumentPart mdp, PDFLink pdfLink,
            int id, string cc, string docNo, string kd) /* Link instead of cell */
        {
            Word.TableCell tblCell = new Word.TableCell();

            Word.ParagraphProperties para_props = new Word.ParagraphProperties();
                Word.SpacingBetweenLines spacing = new Word.SpacingBetweenLines()
                {
                    After = "0",
                    Line = "276",
                    LineRule = Word.LineSpacingRuleValues.Auto
                };
            para_props.Append(spacing);

            tblCell.Append(para_props);


            tblCell.Append(CellPropsWidth(cellWidth),
                pdfLink.CreateMyPng(txt, mdp, id, "documentpdf.png", "http://www.images.example/PDF.aspx?cc="
                    + cc + "&docno=" + docNo + "&kd=" + kd) /* pass hyperlink */
                );

            return tblCell;
        }
        #endregion

        #region  Default Table cell
        /// <summary>
        /// Standard cell: one paragraph from Paragraphs.ParaNormalText with header passed on to it,
        /// and the same 1.15 spacing with nothing after as the other cell helpers.
        /// </summary>
        private Word.TableCell TblCell(string txt, long cellWidth, bool header = false, bool isAlign = false)
        {
            Paragraphs paragraphS = new Paragraphs();

            Word.TableCell tblCell = new Word.TableCell();

            Word.ParagraphProperties paraProps = new Word.ParagraphProperties();
            Word.SpacingBetweenLines spacing = new Word.SpacingBetweenLines() {After = "0", Line = "276", 
                                                                                LineRule = Word.LineSpacingRuleValues.Auto };
            paraProps.Append(spacing);

            tblCell.Append(paraProps);
            tblCell.Append(CellPropsWidth(cellWidth, isAlign), paragraphS.ParaNormalText(txt, header));

            return tblCell;
        }
        #endregion

        #region  Props
        /// <summary>
        /// Width is in Dxa, twentieths of a point, so 1440 is one inch. Text in the cell does not
        /// wrap and is centered vertically.
        /// </summary>
        private Word.TableCellProperties CellPropsWidth(long width, bool isalign = false)
        {
            Word.TableCellProperties tblCellProps = new Word.TableCellProperties();
            Word.TableCellWidth tableCellWidth = new Word.TableCellWidth() { Width = width.ToString(), Type = Word.TableWidthUnitValues.Dxa };

            Word.NoWrap noWrap = new Word.NoWrap();
            Word.TableCellVerticalAlignment verticalAlignment = new Word.TableCellVerticalAlignment() { Val = Word.TableVerticalAlignmentValues.Center };

            tblCellProps.Append(verticalAlignment);
            tblCellProps.Append(tableCellWidth);
            tblCellProps.Append(noWrap);

            return tblCellProps;
        }

        /// <summary>
        /// The Exact height rule keeps the row at this height even when the content is taller,
        /// which holds the spacer rows at 80, 100 or 150 twips. The long is cast to uint.
        /// </summary>
        private Word.TableRowProperties RowPropsHeight(long height)
        {
            Word.TableRowProperties tblRowProps = new Word.TableRowProperties();
            Word.TableRowHeight tblRowHeight = new Word.TableRowHeight()
            {
                Val = (uint)height, HeightType = Word.HeightRuleValues.Exact
            };
            tblRowProps.Append(tblRowHeight);

            return tblRowProps;
        }

        /// <summary>
        /// Makes the table floating and anchored to the text, with 141 twips between the table and
        /// the text on its left and right. It also forbids overlap with other floating tables.
        /// </summary>
        private Word.TableProperties TableProps()
        {
            Word.TableProperties tblProps = new Word.TableProperties();
            Word.TablePositionProperties tblPos = new Word.TablePositionProperties()
            {
                LeftFromText = 141,
                RightFromText = 141,
                VerticalAnchor = Word.VerticalAnchorValues.Text,
                TablePositionY = 1
            };
            Word.TableOverlap tblOverlap = new Word.TableOverlap() { Val = Word.TableOverlapValues.Never };

            tblProps.Append(tblOverlap);
            tblProps.Append(tblPos);
            
            return tblProps;
        }
        #endregion
    }
}
