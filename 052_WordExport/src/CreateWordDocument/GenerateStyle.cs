/*
 * Builds the word-processing style sheet for a generated document. GenerateContentStyle creates a
 * Styles root, appends one Style element from each private factory method in a fixed order, and
 * assigns the result to the given StyleDefinitionsPart. Each factory builds a fresh element tree
 * and the class holds no fields, so one instance can be reused. The set holds a default paragraph
 * style and a default table style, two heading styles, subtitle, body text, table grid, header and
 * footer paragraph styles, and a character style with the first heading's run formatting.
 */
using System;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

namespace WordExport.CreateWordDocument
{
    class GenerateStyle
    {
        /// <summary>
        /// Appends each style in the order shown, which is the order they appear in the part's
        /// styles XML, then stores the finished tree in the part.
        /// </summary>
        public void GenerateContentStyle(StyleDefinitionsPart styleDefPart)
        {
            Styles styles = new Styles();
            styles.Append(Standart());
            styles.Append(Heading());
            styles.Append(UnderHeading());
            styles.Append(SubtitleStyle());
            styles.Append(NormaleTable());
            styles.Append(TableCellStyle());
            styles.Append(TableStyle());
            styles.Append(HeaderStyle());
            styles.Append(FooterStyle());
            styles.Append(Directory());
            // Assigning a new Styles root replaces whatever style tree the part held before, so
            // calling this twice leaves only the second set.
            styleDefPart.Styles = styles;
        }

        private Style Standart()
        {
            // Default = true makes this the paragraph style used where a paragraph names none; the
            // StyleName "Normal" is the name shown to users, while StyleId is the key other
            // elements reference.
            Style style = new Style() { Type = StyleValues.Paragraph, StyleId = "Standard" , Default = true };

            StyleName styleName = new StyleName(){ Val = "Normal"};
            PrimaryStyle primaryStyle = new PrimaryStyle();

            style.Append(styleName);
            style.Append(primaryStyle);

            return style;
        }

        private Style Heading()
        {
            Style style = new Style() { Type = StyleValues.Paragraph, StyleId = "berschrift1" };

            StyleName styleName = new StyleName() { Val = "heading 1" };
            BasedOn basedOn = new BasedOn(){ Val = "Standart"};
            NextParagraphStyle nextParagraphStyle = new NextParagraphStyle(){Val = "Standard"};

            StyleParagraphProperties paragraph = new StyleParagraphProperties();
            // Spacing values are in twentieths of a point, so 240 gives 12 pt above and 12 pt
            // below each heading paragraph.
            SpacingBetweenLines spacingParagraph = new SpacingBetweenLines(){ Before = "240", After = "240" };
            paragraph.Append(spacingParagraph);
            StyleRunProperties styleRunProperties = new StyleRunProperties();
            // Theme font references are used instead of a fixed font name, so the heading follows
            // the document theme's major (heading) fonts for each script.
            RunFonts runFonts = new RunFonts() { AsciiTheme = ThemeFontValues.MajorHighAnsi, HighAnsiTheme = ThemeFontValues.MajorHighAnsi, EastAsiaTheme = ThemeFontValues.MajorEastAsia, ComplexScriptTheme = ThemeFontValues.MajorBidi };
            // Val holds a fixed RGB hex colour alongside the Accent1 theme reference and its
            // ThemeShade, so a reader can use either form.
            Color color = new Color() { Val = "2E74B5", ThemeColor = ThemeColorValues.Accent1, ThemeShade = "BF" };
            // Font sizes are in half-points: 32 means 16 pt, and the complex-script size is set to
            // the same value so both script kinds render alike.
            FontSize fontSize = new FontSize() { Val = "32" };
            FontSizeComplexScript fontSizeComplexScript = new FontSizeComplexScript() { Val = "32" };

            styleRunProperties.Append(runFonts);
            styleRunProperties.Append(color);
            styleRunProperties.Append(fontSize);
            styleRunProperties.Append(fontSizeComplexScript);

            style.Append(styleName);
            style.Append(basedOn);
            style.Append(nextParagraphStyle);
            style.Append(styleRunProperties);
            style.Append(paragraph);

            return style;
        }

        private Style UnderHeading()
        {
            Style style = new Style() { Type = StyleValues.Paragraph, StyleId = "berschrift2" };

            
            StyleName styleName = new StyleName() { Val = "heading 2" };
            BasedOn basedOn = new BasedOn(){ Val = "Standart" };
            UnhideWhenUsed unHideWhenUsed = new UnhideWhenUsed();

            StyleParagraphProperties paragraph = new StyleParagraphProperties();
            // 240 twentieths before is 12 pt and 120 after is 6 pt, so the second heading level
            // sits closer to the text that follows it.
            SpacingBetweenLines spacingParagraph = new SpacingBetweenLines(){ Before = "240", After = "120" };
            paragraph.Append(spacingParagraph);

            style.Append(styleName);
            style.Append(basedOn);
            style.Append(unHideWhenUsed);
            style.Append(paragraph);

            return style;
        }
        private Style TableCellStyle()
        {
            Style style = new Style() { Type = StyleValues.Paragraph, StyleId = "Textkrper" };

            
            //paragraph
            StyleName styleName = new StyleName() { Val = "Body Text" };
            BasedOn basedOn = new BasedOn(){ Val = "Standart" };
            UnhideWhenUsed unHideWhenUsed = new UnhideWhenUsed();

            StyleParagraphProperties paragraph = new StyleParagraphProperties();
            // KeepLines keeps all lines of a paragraph on one page and KeepNext keeps it on the
            // same page as the next paragraph.
            KeepLines keepLines = new KeepLines();
            KeepNext keepNext = new KeepNext();

            paragraph.Append(keepLines);
            paragraph.Append(keepNext);

            style.Append(styleName);
            style.Append(basedOn);
            style.Append(unHideWhenUsed);
            style.Append(paragraph);

            return style;
        }

        private Style NormaleTable()
        {
            Style style = new Style() { Type = StyleValues.Table, StyleId = "NormaleTabelle", Default = true };

            StyleName styleName = new StyleName(){ Val = "Normal Table"};
            // UIPriority 99 sorts this style last in the style list, SemiHidden hides it there,
            // and UnhideWhenUsed shows it again once the document uses it.
            UIPriority uIPriority = new UIPriority() { Val = 99 };
            SemiHidden semiHidden = new SemiHidden();
            UnhideWhenUsed unHideWhenUsed = new UnhideWhenUsed();

            style.Append(styleName);
            style.Append(uIPriority);
            style.Append(semiHidden);
            style.Append(unHideWhenUsed);

            return style;
        }

        private Style TableStyle()
        {
            // Table style with no formatting of its own; it inherits from the default table style
            // above through BasedOn.
            Style style = new Style() { Type = StyleValues.Table, StyleId = "Tabellenraster"};

            StyleName styleName = new StyleName(){ Val = "Table Grid"};
            BasedOn basedOn = new BasedOn(){ Val = "NormaleTabelle"};
            // A priority of 39 places this table style ahead of the default table style in the
            // style list.
            UIPriority uIPriority = new UIPriority() { Val = 39 };
            Rsid rsid = new Rsid() { Val = "007D44BE" };

            style.Append(styleName);
            style.Append(basedOn);
            style.Append(uIPriority);
            style.Append(rsid);

            return style;
        }

        private Style HeaderStyle()
        {
            Style style = new Style() { Type = StyleValues.Paragraph, StyleId = "Kopfzeile" };
            StyleParagraphProperties paragraph = new StyleParagraphProperties();
            Tabs tabs = new Tabs();
            // Tab positions are in twips (1440 per inch): 4536 is about 3.15 in (8 cm) for a
            // centred tab and 9072, twice that, for a right-aligned tab.
            TabStop tab1 = new TabStop() { Val = TabStopValues.Center, Position = 4536 };
            TabStop tab2 = new TabStop() { Val = TabStopValues.Right, Position = 9072 };

            tabs.Append(tab1);
            tabs.Append(tab2);
            // After = 0 removes space below the paragraph, and Line = 240 with the Auto rule means
            // single spacing, since Auto line values count 240ths of a line.
            SpacingBetweenLines space = new SpacingBetweenLines() { After = "0", Line = "240", LineRule = LineSpacingRuleValues.Auto };

            paragraph.Append(tabs);
            paragraph.Append(space);
            style.Append(paragraph);

            return style;
        }

        private Style FooterStyle()
        {
            Style style = new Style() { Type = StyleValues.Paragraph, StyleId = "Fuzeile" };

            StyleParagraphProperties paragraph = new StyleParagraphProperties();
            Tabs tabs = new Tabs();
            // Uses the same tab stops and spacing as the header style; change both methods
            // together to keep header and footer aligned.
            TabStop tab1 = new TabStop() { Val = TabStopValues.Center, Position = 4536 };
            TabStop tab2 = new TabStop() { Val = TabStopValues.Right, Position = 9072 };

            tabs.Append(tab1);
            tabs.Append(tab2);
            SpacingBetweenLines space = new SpacingBetweenLines() { After = "0", Line = "240", LineRule = LineSpacingRuleValues.Auto };

            paragraph.Append(tabs);
            paragraph.Append(space);
            style.Append(paragraph);

            return style;
        }

        private Style SubtitleStyle()
        {
            Style style = new Style() { Type = StyleValues.Paragraph, StyleId = "Untertitel" };

            StyleName name = new StyleName() { Val = "Subtitle" };
            PrimaryStyle prim = new PrimaryStyle();
            NextParagraphStyle next = new NextParagraphStyle() { Val = "Standert" };

            StyleParagraphProperties paragraph = new StyleParagraphProperties();
            // Only a level is set and no numbering instance is given; the level index is
            // zero-based, so 1 selects the second list level.
            NumberingProperties num = new NumberingProperties();
            NumberingLevelReference numRef = new NumberingLevelReference(){ Val = 1 };
            num.Append(numRef);
            paragraph.Append(num);

            style.Append(name);
            style.Append(prim);
            style.Append(next);
            style.Append(paragraph);

            return style;
        }

        private Style Directory()
        {
            // CustomStyle marks this character style as user-defined; its run properties repeat
            // those of the first heading, so edits to one should be mirrored in the other.
            Style s = new Style() { Type = StyleValues.Character, StyleId = "berschrift1Zchn", CustomStyle = true };
            StyleRunProperties styleRunProperties = new StyleRunProperties();
            RunFonts runFonts = new RunFonts() { AsciiTheme = ThemeFontValues.MajorHighAnsi, HighAnsiTheme = ThemeFontValues.MajorHighAnsi, EastAsiaTheme = ThemeFontValues.MajorEastAsia, ComplexScriptTheme = ThemeFontValues.MajorBidi };
            Color color = new Color() { Val = "2E74B5", ThemeColor = ThemeColorValues.Accent1, ThemeShade = "BF" };
            FontSize fontSize = new FontSize() { Val = "32" };
            FontSizeComplexScript fontSizeComplexScript = new FontSizeComplexScript() { Val = "32" };
            styleRunProperties.Append(runFonts);
            styleRunProperties.Append(color);
            styleRunProperties.Append(fontSize);
            styleRunProperties.Append(fontSizeComplexScript);


            s.Append(styleRunProperties);
            return s;
        }
    }
}
