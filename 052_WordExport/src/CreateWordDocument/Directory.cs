/*
 * Builds a Word table-of-contents block as Open XML. The result is a content control holding a
 * localized heading paragraph, one paragraph per title carrying a hyperlink, and a closing
 * paragraph. The TOC field is split across paragraphs: its begin, code and separate runs go into
 * the first entry paragraph and its end run into the last paragraph, so every entry sits inside
 * the field result. Each hyperlink anchor is a fixed prefix plus a per-instance counter, and each
 * anchor-to-title pair is recorded in a static map readable through ID_TITLE.
 */
using System.Collections.Generic;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Wordprocessing;

// ReSharper disable once CheckNamespace
namespace WordExport.CreateWordDocument
{
    public class Directory
    {
        /// <summary>
        /// Counter appended to the anchor prefix; it starts at 1 and grows by one per hyperlink, so
        /// entries within one instance get distinct anchors.
        /// </summary>
        private int id = 1;
        /// <summary>
        /// Static and shared by all instances, but the constructor replaces it, so ID_TITLE holds
        /// only entries made since the latest construction.
        /// </summary>
        private static Dictionary<string, string> m_dic_ID_Title;

        public Directory()
        {
            m_dic_ID_Title = new Dictionary<string, string>();
        }

        /// <summary>
        /// Returns a new Body holding one content block. With an empty list, only the heading and
        /// the closing paragraph are produced.
        /// </summary>
        public Body CreateDirectory(List<string> patentTitle)
        {
            var m_body = new Body();

            var m_block = new SdtBlock();
            var m_contentBlock = new SdtContentBlock();
            var m_sdtProps = new SdtProperties();

            var m_docPartObj = new SdtContentDocPartObject();
            // This gallery value marks the content control as a table of contents for Word.
            var m_docPartGal = new DocPartGallery() { Val = "Table of Contents" };

            m_docPartObj.Append(m_docPartGal);
            m_sdtProps.Append(m_docPartObj);

            var paragraph = new Paragraph();
            var runPara = new Run();

            var runProps = new RunProperties();

            RunStyle runStylePara = new RunStyle() { Val = "berschrift1Zchn" };
            RunFonts font = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };

            runProps.Append(font);
            runProps.Append(runStylePara);

            var tbText = new Text
                {
                    Text = LngSelect.LocalisationDb.GetLng(7114L)
                };

            runPara.Append(runProps);
            runPara.Append(tbText);

            paragraph.Append(runPara);
            m_contentBlock.Append(paragraph);

            // Ensures the field's opening runs are written once, into the first entry paragraph
            // only.
            bool firstEntry = true;

            foreach (var dirEntryRowData in patentTitle)
            {
                m_contentBlock.Append(SetDirecoriesEntries(dirEntryRowData, firstEntry));
                firstEntry = false;
            }

            // Appended after all entries because it carries the field's end marker.
            m_contentBlock.Append(DirectoryLevelsEnd());

            // Properties go in before content to match the schema order of a content control.
            m_block.Append(m_sdtProps);
            m_block.Append(m_contentBlock);

            m_body.Append(m_block);
            return m_body;
        }

        private Paragraph SetDirecoriesEntries(string title, bool firstEntry)
        {
            var lstPara = new Paragraph(DirectoryProps());

            if (firstEntry)
            {
                //<Field Directory>
                var m_run = new Run(
                                RunProps(),
                                new FieldChar() { FieldCharType = FieldCharValues.Begin });

                var m_cmds = new Run(
                                RunProps(),
                                new FieldCode() { Space = SpaceProcessingModeValues.Preserve, Text = " TOC \\o \"1-1\" \\h \\z \\u " });

                // The separate marker starts the field result, so the hyperlink appended after it
                // is the first listed entry.
                var m_end = new Run(
                                RunProps(),
                                new FieldChar() { FieldCharType = FieldCharValues.Separate });
                //</Field Directory>

                lstPara.Append(m_run);
                lstPara.Append(m_cmds);
                lstPara.Append(m_end);
            }

            lstPara.Append(DirectoryHyperlinks(title));// For topics link to the content

            return lstPara;
        }

        private Paragraph DirectoryLevelsEnd()
        {
            Paragraph para = new Paragraph();

            Run run = new Run(RunProps()
                        , new FieldChar
                                {
                                    FieldCharType = FieldCharValues.End
                                });
            para.Append(run);

            return para;
        }

        private ParagraphProperties DirectoryProps()
        {
            var paraProps = new ParagraphProperties();

            // Right-aligned dot-leader tab at 9062 twips, about 16 cm from the margin.
            var tabs = new Tabs(
                            new TabStop()
                            {
                                Val = TabStopValues.Right,
                                Leader = TabStopLeaderCharValues.Dot,
                                Position = 9062
                            });

            paraProps.Append(tabs);

            return paraProps;
        }

        public Hyperlink DirectoryHyperlinks(string title)
        {
            // With id 3, for example, the anchor becomes "_Toc374002653", since the counter is
            // concatenated with no separator.
            var hlink = new Hyperlink() { History = true, Anchor = "_Toc37400265" + id };
            // Dictionary.Add throws on a repeated key, but keys stay unique within one instance
            // because id only increases.
            m_dic_ID_Title.Add("_Toc37400265" + id, title);
            id++;

            var runTitles = new Run(
                                RunProps()
                                , new Text()
                                {
                                    Text = title
                                }
            );

            hlink.Append(runTitles);

            return hlink;
        }

        public static Dictionary<string, string> ID_TITLE
        {
            get { return m_dic_ID_Title; }
        }

        /// <summary>
        /// Builds new elements on each call, because an Open XML element can belong to only one
        /// parent.
        /// </summary>
        private RunProperties RunProps()
        {
            RunFonts runFonts = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
            // Font size is given in half-points, so "18" means 9 pt.
            FontSize fontSize = new FontSize() { Val = "18" };

            return new RunProperties(
                                fontSize
                                , runFonts
            );
        }
    }
}
