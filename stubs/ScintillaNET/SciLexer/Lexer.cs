// Stands in for SciLexer.dll, the native lexer library of Scintilla that ScintillaNET 2.x loads.
// Only the "sql" lexer, with the styles the editor's sip_syntaxHL.xml uses: words of keyword list
// 0 (WORD), other words (IDENTIFIER), numbers (NUMBER), "..." (STRING), '...' (CHARACTER),
// operators (OPERATOR); anything else is DEFAULT. Any other lexer name styles nothing.
using System;
using System.Collections.Generic;

namespace SciLexer
{
    public class StyleRun
    {
        public int Start;
        public int Length;
        public string Style;

        public StyleRun(int iStart, int iLength, string sStyle)
        {
            Start = iStart;
            Length = iLength;
            Style = sStyle;
        }
    }

    public static class Lexer
    {
        private const string Operators = "()[]{}<>=!+-*/,;:&|^~%?";

        public static List<StyleRun> Lex(string sLexerName, string sText, IList<string> oKeywordLists)
        {
            List<StyleRun> oRuns = new List<StyleRun>();
            if (!String.Equals(sLexerName, "sql", StringComparison.OrdinalIgnoreCase))
                return oRuns;

            HashSet<string> oKeywords = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            if (oKeywordLists != null && oKeywordLists.Count > 0 && oKeywordLists[0] != null)
                oKeywords.UnionWith(oKeywordLists[0].Split(new char[] { ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries));

            int i = 0;
            while (i < sText.Length)
            {
                char c = sText[i];
                int iStart = i;
                if (c == '"' || c == '\'')
                {
                    // an open quote runs to the end of the text
                    i++;
                    while (i < sText.Length && sText[i] != c)
                        i++;
                    if (i < sText.Length)
                        i++;
                    oRuns.Add(new StyleRun(iStart, i - iStart, c == '"' ? "STRING" : "CHARACTER"));
                }
                else if (Char.IsDigit(c))
                {
                    while (i < sText.Length && (Char.IsLetterOrDigit(sText[i]) || sText[i] == '.'))
                        i++;
                    oRuns.Add(new StyleRun(iStart, i - iStart, "NUMBER"));
                }
                else if (Char.IsLetter(c) || c == '_')
                {
                    while (i < sText.Length && (Char.IsLetterOrDigit(sText[i]) || sText[i] == '_'))
                        i++;
                    string sWord = sText.Substring(iStart, i - iStart);
                    oRuns.Add(new StyleRun(iStart, i - iStart, oKeywords.Contains(sWord) ? "WORD" : "IDENTIFIER"));
                }
                else if (Operators.IndexOf(c) >= 0)
                {
                    i++;
                    oRuns.Add(new StyleRun(iStart, 1, "OPERATOR"));
                }
                else
                {
                    i++;
                }
            }
            return oRuns;
        }
    }
}
