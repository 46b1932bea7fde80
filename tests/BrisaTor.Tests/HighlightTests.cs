/*
 * Checks the RTF that RtfHighlighter's Interface builds from a text and its terms. Highlight takes
 * a comma-separated term list with preset formats, and HighlightC takes one definition per term.
 * Each test compares only the body after the font-size header, where a match is wrapped in colour,
 * highlight and bold codes.
 */
using RtfHighlighter;
using Xunit;

namespace BrisaTor.Tests
{
    public class HighlightTests
    {
        /// <summary>
        /// Cuts the RTF after the header line ending in the default font size, so asserts see only
        /// the converted text and its closing " }".
        /// </summary>
        private static string Body(string rtf)
        {
            // the text after the header line that sets the default font size
            const string head = "\\fs17 \n";
            return rtf.Substring(rtf.IndexOf(head) + head.Length);
        }

        [Fact]
        public void Highlight_MarksEachTermWithItsPresetFormat()
        {
            string rtf;
            // Terms are split at commas and trimmed; matching ignores case (Cell) but needs whole
            // words, so cellar stays plain.
            new Interface().Highlight("A fuel cell, a Cell phone\nno cellar", "cell, fuel", out rtf);

            Assert.StartsWith("{\\rtf1\\ansi", rtf);
            Assert.EndsWith(" }", rtf);
            // first term greenish, second yellowish; colour indices follow the colour table
            Assert.Contains("\\red172\\green230\\blue198", rtf);
            Assert.Contains("\\red241\\green250\\blue86", rtf);
            // cell, the first term, gets highlight 3 and fuel highlight 4; after each match, bold
            // and highlight are switched off and colour 1 is set again, and the newline became
            // \par.
            Assert.Equal(
                "A \\cf1\\highlight4\\b fuel\\b0\\highlight0\\cf1  \\cf1\\highlight3\\b cell\\b0\\highlight0\\cf1 , a " +
                "\\cf1\\highlight3\\b Cell\\b0\\highlight0\\cf1  phone\\par no cellar }",
                Body(rtf));
        }

        [Fact]
        public void Highlight_SplitsATermThatLiesInsideAnother()
        {
            string rtf;
            // fuel cell is the second term (highlight 4); the first term cell inside it starts its
            // own format, so the outer one ends after "fuel ".
            new Interface().Highlight("fuel cell here", "cell, fuel cell", out rtf);

            // "fuel cell" keeps its format up to the inner "cell", which takes its own
            Assert.Equal(
                "\\cf1\\highlight4\\b fuel \\b0\\highlight0\\cf1 \\cf1\\highlight3\\b cell\\b0\\highlight0\\cf1  here }",
                Body(rtf));
        }

        [Fact]
        public void HighlightC_UsesTheGivenFormatsAndWildcards()
        {
            string rtf;
            // Each definition holds a pattern, a bold flag and two RGB triples: the text colour
            // (cf3) and the highlight (4); fuel* matches Fuels, and FUEL* is the same term again,
            // ignoring case.
            new Interface().HighlightC("Fuels burn {fast}", new[]
            {
                new[] { "fuel*", "0", "255", "0", "0", "0", "0", "255" },
                new[] { "FUEL*", "1", "0", "255", "0", "0", "0", "0" },
            }, out rtf);

            // the first definition of a term wins; not bold, red on blue
            Assert.Contains(";\\red255\\green0\\blue0;\\red0\\green0\\blue255;}", rtf);
            // Braces in the text come out escaped as \{ and \}.
            Assert.Equal("\\cf3\\highlight4 Fuels\\highlight0\\cf1  burn \\{fast\\} }", Body(rtf));
        }

        [Fact]
        public void Highlight_WithNoTermsOrNoMatch_GivesThePlainText()
        {
            string rtf;
            var itf = new Interface();

            // A list of only blanks and commas gives no terms, with the same output as a term that
            // never matches.
            itf.Highlight("nothing to see", " , ,", out rtf);
            Assert.Equal("nothing to see }", Body(rtf));

            itf.Highlight("nothing to see", "absent", out rtf);
            Assert.Equal("nothing to see }", Body(rtf));
            Assert.DoesNotContain("\\highlight", rtf);
        }
    }
}
