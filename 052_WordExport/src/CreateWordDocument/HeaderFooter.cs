/*
 * Builds the headers and footers for a Word document, using the Open XML SDK.
 * DeleteHeaderReferences is meant to run first: it strips existing header and footer parts and
 * references according to the options, then takes the template's section properties out of the
 * body and keeps them. SectionHeaderFooter then returns a section for each call, which is the kept
 * template section the first time and a new A4 section afterwards. It attaches new header and
 * footer parts, whose content comes from GenerateHeader and GenerateFooter.
 */
using System;
using System.Collections.Generic;
using System.Text;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using A = DocumentFormat.OpenXml.Drawing;
using DW = DocumentFormat.OpenXml.Drawing.Wordprocessing;
using PIC = DocumentFormat.OpenXml.Drawing.Pictures;
using DocumentFormat.OpenXml.Vml;
using System.Linq;


namespace WordExport.CreateWordDocument
{
    class HeaderFooter
    {
        /// <summary>
        /// Stays true until the kept template section has been handed out once, so only the first
        /// section reuses it.
        /// </summary>
        private bool sectProbsSame = true;
        /// <summary>
        /// Counter behind the header relationship ids "hefId1", "hefId2" and so on, kept per
        /// instance.
        /// </summary>
        private int m_headId = 0;
        public SectionProperties newSectionProps;
        public void DeleteHeaderReferences(MainDocumentPart mdp)
        {
            // Runs only if the body has a section properties element somewhere.
            if (mdp.Document.Body.Descendants<SectionProperties>().FirstOrDefault() != null)
            {

                // Only direct body children are listed, so a section inside a paragraph's
                // properties keeps its header and footer references.
                IEnumerable<SectionProperties> sectPrList =
                  mdp.Document.Body.Elements<SectionProperties>();

                if ((Options.Word.CreateHeader))
                {
                	mdp.DeleteParts(mdp.HeaderParts);
                	
                    foreach (var sectPr in sectPrList)
                    {
                        sectPr.RemoveAllChildren<HeaderReference>();
                    }
                }

                if ((Options.Word.CreateFooter))
                {
                	mdp.DeleteParts(mdp.FooterParts);
                	
                    foreach (var sectPr in sectPrList)
                    {
                        sectPr.RemoveAllChildren<FooterReference>();
                    }
                }

                // Keeps the first descendant section, which may be nested in a paragraph. The next
                // line removes only direct body children, so a nested section stays in the
                // document.
                newSectionProps = mdp.Document.Body.Descendants<SectionProperties>().FirstOrDefault();
                mdp.Document.Body.RemoveAllChildren<SectionProperties>();
            }
        }

        public SectionProperties GetTemplateSection()
        {
            return newSectionProps;
        }

        public SectionProperties SectionHeaderFooter(string txtHead, string txtFoot, MainDocumentPart mdp)
        {
            // 11906 by 16838 twentieths of a point is 210 by 297 mm, the A4 page size.
            SectionProperties sectPrA4 = new SectionProperties() { RsidR = "00977549" };
            PageSize pageSize1 = new PageSize() { Width = (UInt32Value)11906U, Height = (UInt32Value)16838U };
            sectPrA4.Append(pageSize1);
            SectionProperties sectPr;



            // The first call after DeleteHeaderReferences found a template section returns that
            // section. Every later call, or every call when there was none, gets a new A4 section.
            if (newSectionProps != null && sectProbsSame)
            {
                sectPr = newSectionProps;
                sectProbsSame = false;
            }
            else
                sectPr = sectPrA4;

            // A header is always added when no template path is set, even with empty text.
            if (Options.Word.CreateHeader || Options.Word.TemplatePath == "")
            {
                HeaderReference headRef = new HeaderReference() { Type = HeaderFooterValues.Default, Id = SetHeaderId(txtHead, mdp) };

                sectPr.Append(headRef);
            }

            // Without a template, a footer is added only for non-empty text. For example,
            // TemplatePath "" and txtFoot "" add no footer unless CreateFooter is set.
            if (Options.Word.CreateFooter || (Options.Word.TemplatePath == "" && txtFoot != ""))
            {
                FooterReference footerRef1 = new FooterReference() { Type = HeaderFooterValues.Default, Id = SetFooterId(txtFoot, mdp) };

                sectPr.Append(footerRef1);
            }
            return sectPr;
        }

        private string SetHeaderId(string txt, MainDocumentPart mdp)
        {
            try
            {
                // The counter is raised before the part is added, so a failed add still uses up
                // that number.
                m_headId++;
                HeaderPart headerPart1 = mdp.AddNewPart<HeaderPart>("hefId" + m_headId);
                GenerateHeader(headerPart1, txt);
                // Returns the same id the part was registered under, which the header reference
                // then points to.
                return "hefId" + m_headId;
            }
            catch (Exception ex)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
                Console.WriteLine(ex);
                // On failure the caller gets null, and that null becomes the reference's Id.
                return null;
            }
        }

        public string SetFooterId(string txt, MainDocumentPart mdp)
        {
            try
            {
                // Each footer gets its own relationship id assigned by the package.
                FooterPart footerPart1 = mdp.AddNewPart<FooterPart>();
                GenerateFooter(footerPart1, txt);
                // The id is read back from the package rather than chosen here.
                return mdp.GetIdOfPart(footerPart1);
            }
            catch (Exception ex)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
                Console.WriteLine();
                return null;
            }
        }

        /// <summary>
        /// Produces one paragraph laid out as "txt", a right-aligned tab at the margin, then "Page
        /// N / M". N comes from a complex PAGE field and M from a simple NUMPAGES field.
        /// </summary>
        public void GenerateHeader(HeaderPart headerPart, string txt)
        {
            Header header = new Header();

            Paragraph paragraph1 = new Paragraph();

            ParagraphProperties paragraphProperties1 = new ParagraphProperties();
            ParagraphStyleId paragraphStyleId1 = new ParagraphStyleId() { Val = "Kopfzeile" };

            paragraphProperties1.Append(paragraphStyleId1);

            Run run1 = new Run();
            run1.Append(RunProps());
            run1.Append(new Text() { Text = txt });

            Run run2 = new Run();
            run2.Append(RunProps());
            // The positional tab is measured from the margin, so the page number sits at the right
            // margin whatever indents apply.
            run2.Append(new PositionalTab() { Alignment = AbsolutePositionTabAlignmentValues.Right, RelativeTo = AbsolutePositionTabPositioningBaseValues.Margin, Leader = AbsolutePositionTabLeaderCharValues.None });

            Run run3 = new Run();
            run3.Append(RunProps());
            run3.Append(new Text("Page ") { Space = SpaceProcessingModeValues.Preserve });

            Run run4 = new Run();
            run4.Append(RunProps());
            // The PAGE field is built from a begin character, a code run and an end character,
            // with no separate result run.
            run4.Append(new FieldChar() { FieldCharType = FieldCharValues.Begin });

            Run run5 = new Run();
            run5.Append(RunProps());
            run5.Append(new FieldCode() { Space = SpaceProcessingModeValues.Preserve, Text = " PAGE " });

            Run run6 = new Run();
            run6.Append(RunProps());
            run6.Append(new FieldChar() { FieldCharType = FieldCharValues.End });

            Run run7 = new Run();
            run7.Append(RunProps());
            run7.Append(new Text() { Text = " / " });

            Run run8 = new Run();
            run8.Append(RunProps());
            // run8 is wrapped inside the simple field as its content, so it is not appended to the
            // paragraph on its own.
            SimpleField simpleField1 = new SimpleField(run8) { Instruction = " NUMPAGES  \\* MERGEFORMAT" };

            paragraph1.Append(run1);
            paragraph1.Append(run2);
            paragraph1.Append(run3);
            paragraph1.Append(run4);
            paragraph1.Append(run5);
            paragraph1.Append(run6);
            paragraph1.Append(run7);
            paragraph1.Append(simpleField1);
            // Paragraph properties have to be the paragraph's first child, so they are prepended
            // after the runs are in place.
            paragraph1.PrependChild(paragraphProperties1);

            header.Append(paragraph1);
            headerPart.Header = header;
        }

        /// <summary>
        /// The footer has a paragraph with a horizontal rule followed by the text, then a second
        /// empty paragraph with its own style id.
        /// </summary>
        public void GenerateFooter(FooterPart footerPart1, string txt)
        {
            Footer footer = new Footer();

            Paragraph paragraph1 = new Paragraph();

            ParagraphProperties paragraphProperties1 = new ParagraphProperties();
            ParagraphStyleId paragraphStyleId1 = new ParagraphStyleId() { Val = "Fuzeile" };

            paragraphProperties1.Append(paragraphStyleId1);

            Run run1 = new Run();
            run1.Append(RunProps());
            run1.Append(new Picture(new DocumentFormat.OpenXml.Vml.Rectangle()
                                     {
                                       Id = "_x0000_i1025",
                                       Style = "width:0;height:1.5pt",
                                       Horizontal = true,
                                       HorizontalStandard = true,
                                       HorizontalAlignment = DocumentFormat.OpenXml.Vml.Office.HorizontalRuleAlignmentValues.Center,
                                       FillColor = "#a0a0a0",
                                       Stroked = false
                                     }));

            Run run2 = new Run();
            run2.Append(RunProps());
            run2.Append(new Text() { Text = txt });

            paragraph1.Append(run1);
            paragraph1.Append(run2);
            paragraph1.PrependChild(paragraphProperties1);

            Paragraph paragraph2 = new Paragraph();

            ParagraphProperties paragraphProperties2 = new ParagraphProperties();
            ParagraphStyleId paragraphStyleId2 = new ParagraphStyleId() { Val = "Untertitel" };

            paragraphProperties2.Append(paragraphStyleId2);

            paragraph2.Append(paragraphProperties2);

            footer.Append(paragraph1);
            footer.Append(paragraph2);
            footerPart1.Footer = footer;
        }

        /// <summary>
        /// Returns a new instance on each call because an Open XML element can have only one
        /// parent. Sharing one instance across runs would fail when it is appended a second time.
        /// </summary>
        private RunProperties RunProps()
        {
            RunProperties runProperties1 = new RunProperties();
            RunFonts runFonts1 = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
            // Font size is given in half-points, so "18" means 9 pt.
            FontSize fontSize1 = new FontSize() { Val = "18" };
            runProperties1.Append(fontSize1);
            runProperties1.Append(runFonts1);
            return runProperties1;
        }
    }
}
