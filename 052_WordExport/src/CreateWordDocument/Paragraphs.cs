/*
 * Builds Open XML WordprocessingML runs and paragraphs for an export: plain Verdana body text,
 * bookmarked or hyperlinked document-number headings, and subheadings with an optional trailing
 * alternative text. Each public method returns a new, detached element, and the caller must append
 * it to a body. Heading and subheading paragraphs reference the styles "berschrift1" and
 * "berschrift2". Most runs get direct formatting only when Options.Word.TemplatePath is an empty
 * string; otherwise they carry just their text. FillHeader and Hyperlink advance the counters
 * m_directoryId and m_linkId, so the order of calls decides which bookmark and link ids each
 * heading gets.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;

namespace WordExport.CreateWordDocument
{
    class Paragraphs : FullDocument
    {
        public Paragraphs()
        {
            Console.WriteLine("");
        }

        /// <summary>
        /// Returns one run in Verdana at size 18, which Open XML counts in half-points, so 9pt.
        /// Unlike the other builders, it attaches its properties without checking the template
        /// path.
        /// </summary>
        public Run RunNormalText(String txt)
        {
            Run run = new Run();
            RunProperties runProperties = new RunProperties();
            RunFonts runFonts = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
            FontSize fontSize = new FontSize() { Val = "18" };
            runProperties.Append(runFonts);
            runProperties.Append(fontSize);
            Text text = new Text();
            // Preserve keeps leading and trailing spaces in txt, which Word would otherwise drop.
            text.Space = SpaceProcessingModeValues.Preserve;
            text.Text = txt;
            run.Append(runProperties);
            run.Append(text);
            return run;
        }
        public Paragraph ParaNormalText(String txt, bool header = false, bool bolded = false)
        {
            Paragraph para = new Paragraph();
            ParagraphProperties paraProp = new ParagraphProperties();
            // There is no space after the paragraph. With the Auto rule, Line is in 240ths of a
            // line, so 276 gives 1.15 line spacing.
            SpacingBetweenLines spacingLines = new SpacingBetweenLines() { After = "0", Line = "276", LineRule = LineSpacingRuleValues.Auto };
            paraProp.Append(spacingLines);
            Run run = new Run();
            new Highlighting();

            RunProperties runProperties = new RunProperties();
            RunFonts runFonts = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
            runProperties.Append(runFonts);

            // Find/Add a special bit for when the paragraph is ""
            if (txt == "")
            {
                // An empty paragraph has no visible run text, so its 9pt size, including the
                // complex-script size, goes on the paragraph mark instead of the run.
                ParagraphMarkRunProperties paraMarkRunProp = new ParagraphMarkRunProperties();
                FontSize fontSize = new FontSize() { Val = "18" };
                FontSizeComplexScript fontSizeComplexScript = new FontSizeComplexScript() { Val = "18" };
                paraMarkRunProp.Append(fontSize);
                paraMarkRunProp.Append(fontSizeComplexScript);
                paraProp.Append(paraMarkRunProp);
            }
            else
            {
                // Non-empty text carries the size on the run itself. A null txt also takes this
                // branch, because only the empty string matches above.
                FontSize fontSize = new FontSize() { Val = "18" };
                runProperties.Append(fontSize);
            }
            // Bold?
            if (bolded)
            {
                Bold boldwords = new Bold();
                runProperties.Append(boldwords);
            }

            // Header Paragraph
            if (header)
            {
                // Header paragraphs use the same theme-tinted colour as subheading runs.
                Color headerColour = new Color() { Val = "595959", ThemeColor = ThemeColorValues.Text1, ThemeTint = "A6" };
                runProperties.Append(headerColour);
            }

            Text text = new Text();
            text.Space = SpaceProcessingModeValues.Preserve;
            text.Text = txt;
            // When a template path is set, the run properties built above, including bold and
            // header colour, are dropped and only the text is written.
            if (Options.Word.TemplatePath == "")
                run.Append(runProperties);
            run.Append(text);
            para.Append(paraProp);
            para.Append(run);
            return para;
        }

        public Paragraph FillHeader(String docNo, bool hyplink, String uri, MainDocumentPart mdp)
        {
            Paragraph paragraph = new Paragraph();
            ParagraphProperties paragraphProperties = new ParagraphProperties();
            
            ParagraphStyleId paragraphStyleId = new ParagraphStyleId() { Val = "berschrift1" };

            paragraphProperties.Append(paragraphStyleId);
            paragraph.Append(paragraphProperties);
            // Check the directory dictionary if it exists first
            foreach (KeyValuePair<string, string> dic in Directory.ID_TITLE)
                if (docNo == dic.Value)
                {
                    // The first directory entry whose value equals docNo wraps the heading in a
                    // bookmark named by that entry's key. Start and end share one id, which is how
                    // Word pairs them. The counter then moves on, so if this bookmark gets 5 the
                    // next gets 6.
                    BookmarkStart bstartH = new BookmarkStart() { Name = dic.Key, Id = m_directoryId.ToString() };
                    BookmarkEnd bend = new BookmarkEnd() { Id = m_directoryId.ToString() };
                    m_directoryId++;
                    if (hyplink)
                    {
                        paragraph.Append(bstartH);
                        paragraph.Append(Hyperlink(uri, docNo, mdp));
                        paragraph.Append(bend);
                    }
                    else
                    {
                        paragraph.Append(bstartH);
                        paragraph.Append(GetDocNoRun(docNo));
                        paragraph.Append(bend);
                    }

                    // Returning inside the loop means only the first matching entry is bookmarked,
                    // even if several values equal docNo.
                    return paragraph;
                }
            // Not in our directory so we move on to add
            if (hyplink)
                paragraph.Append(Hyperlink(uri, docNo, mdp));
            else
                paragraph.Append(GetDocNoRun(docNo));

            return paragraph;
        }

        private Hyperlink Hyperlink(String uri, String docNo, MainDocumentPart mdp)
        {
            // Registers the uri with the main document part through the helper before the link
            // element is built.
            Hyperlinks helper = new Hyperlinks();
            helper.AddHyperlinkId(uri, mdp);

            // The link id is "hId" plus the counter, e.g. "hId3" when m_linkId is 3, and the
            // increment makes the next call produce "hId4". History marks the link for Word's
            // visited-link tracking.
            Hyperlink hpl = new Hyperlink() { History = true, Id = "hId" + m_linkId };
            m_linkId++;
                                // The visible link text is the same bold heading run used for
                                // unlinked headings.
                                hpl.Append(GetDocNoRun(docNo));
            return hpl;
        }

        private Run GetDocNoRun(String docNo)
        {
            Run run = new Run();

            RunProperties runProp = new RunProperties();
            Bold bold = new Bold();
            Color color = new Color() { Val = "365F91", ThemeColor = ThemeColorValues.Accent1, ThemeShade = "BF" };
            // 20 half-points makes document-number headings 10pt, against 9pt body text.
            FontSize fontsize = new FontSize() { Val = "20"};
            RunFonts runFonts = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
            runProp.Append(runFonts);
            runProp.Append(bold);
            runProp.Append(color);
            runProp.Append(fontsize);

            // The run properties, when attached, go in front of the LastRenderedPageBreak, as they
            // must be the first child of the run.
            var lastRenPageBreak = new LastRenderedPageBreak();
            run.Append(lastRenPageBreak);
            if (Options.Word.TemplatePath == "")
                run.PrependChild(runProp);
            // The text is appended last, so it follows both the page-break marker and any
            // prepended properties.
            run.Append(GetText(docNo));

            return run;
        }

        public Paragraph UnderHeader(String txt, String txtAlternative)
        {
            Paragraph paragraph = new Paragraph();
            ParagraphProperties paragraphProperties = new ParagraphProperties();
            ParagraphStyleId paragraphStyleId = new ParagraphStyleId() { Val = "berschrift2" };
            // The spell-start and spell-end markers bracket both runs, so the subheading and its
            // alternative sit inside one proofing-error range.
            ProofError proofErrorS = new ProofError() { Type = ProofingErrorValues.SpellStart };
            ProofError proofErrorE = new ProofError() { Type = ProofingErrorValues.SpellEnd };
            paragraphProperties.Append(paragraphStyleId);

            paragraph.Append(paragraphProperties);
            paragraph.Append(proofErrorS);
            paragraph.Append(GetUnderHeadString(txt));
            // An empty alternative adds nothing. A null one does not equal "" and yields a run
            // holding a single space, since concatenating null with " " gives " ".
            if (txtAlternative != "")
                paragraph.Append(GetUnderHeaderStringAlternative(" " + txtAlternative));
            paragraph.Append(proofErrorE);
            
            return paragraph;
        }
        /// <summary>
        /// Builds the alternative part as unbolded 9pt Verdana, so it reads lighter than the 10pt
        /// bold subheading before it.
        /// </summary>
        private Run GetUnderHeaderStringAlternative(String txtAlternative)
        {
            Run run = new Run();
            RunProperties runProp = new RunProperties();
                FontSize fontsize = new FontSize() { Val = "18" };
                RunFonts runFonts = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
                runProp.Append(fontsize);
                runProp.Append(runFonts);
           
            if(Options.Word.TemplatePath=="")
            run.Append(runProp);
            run.Append(GetText(txtAlternative));
            return run;
        }
        /// <summary>
        /// The subheading run is bold 10pt Verdana in the theme-tinted text colour. Like the
        /// others, it drops these properties when a template path is set.
        /// </summary>
        private Run GetUnderHeadString(String txt)
        {
            Run run = new Run();
            RunProperties runProp = new RunProperties();
            Bold bold = new Bold();
            Color color = new Color() { Val = "595959", ThemeColor = ThemeColorValues.Text1, ThemeTint = "A6" };
                FontSize fontsize = new FontSize() { Val = "20" };
                RunFonts runFonts = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };

            runProp.Append(bold);
            runProp.Append(color);
            runProp.Append(fontsize);
            runProp.Append(runFonts);
            
            if(Options.Word.TemplatePath=="")
            run.Append(runProp);
            run.Append(GetText(txt));

            return run;
        }
        /// <summary>
        /// Every text node from the private builders goes through here, so spaces survive, such as
        /// the one prefixed to the alternative in UnderHeader.
        /// </summary>
        private Text GetText(String txt)
        {
            Text text = new Text(txt);
            text.Space = SpaceProcessingModeValues.Preserve;
            return text;
        }
    }
}
