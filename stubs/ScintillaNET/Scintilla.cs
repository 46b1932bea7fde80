// Stands in for ScintillaNET.Scintilla of ScintillaNET 2.x (not served), over a RichTextBox. Only
// the members the query editor (044 SyntaxHighlighting) calls: ConfigurationManager, IsBraceMatching,
// Scrolling, LineWrapping. The text is styled by the lexer and styles of the configured language,
// again after every change.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ScintillaNET
{
    public enum LineWrappingMode
    {
        None = 0,
        Word = 1
    }

    public class Scintilla : RichTextBox
    {
        private ConfigurationManager m_oConfigurationManager;
        private Scrolling m_oScrolling;
        private LineWrapping m_oLineWrapping;
        private bool m_bIsBraceMatching;
        private bool m_bStyling;

        public Scintilla()
        {
            m_oConfigurationManager = new ConfigurationManager(this);
            m_oScrolling = new Scrolling(this);
            m_oLineWrapping = new LineWrapping(this);
        }

        public ConfigurationManager ConfigurationManager
        {
            get { return m_oConfigurationManager; }
        }

        public Scrolling Scrolling
        {
            get { return m_oScrolling; }
        }

        public LineWrapping LineWrapping
        {
            get { return m_oLineWrapping; }
        }

        // lights the brace at or before the caret and its partner (BRACELIGHT), or a brace
        // without partner (BRACEBAD)
        public bool IsBraceMatching
        {
            get { return m_bIsBraceMatching; }
            set
            {
                m_bIsBraceMatching = value;
                Colourise();
            }
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            Colourise();
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            Colourise();
        }

        protected override void OnSelectionChanged(EventArgs e)
        {
            base.OnSelectionChanged(e);
            if (m_bIsBraceMatching && SelectionLength == 0)
                Colourise();
        }

        // applies the colours of the configured styles to the whole text, keeping the selection
        // (the box keeps no formats set before its handle exists; font styles are left out, since
        // Mono's RichTextBox misplaces the text after a change of font within a line)
        internal void Colourise()
        {
            if (m_bStyling || m_oConfigurationManager.LexerName == null || !IsHandleCreated)
                return;

            m_bStyling = true;
            int iSelStart = SelectionStart;
            int iSelLength = SelectionLength;
            try
            {
                string sText = Text;
                SelectAll();
                ApplyStyle("DEFAULT", true);

                foreach (SciLexer.StyleRun oRun in SciLexer.Lexer.Lex(m_oConfigurationManager.LexerName, sText, m_oConfigurationManager.Keywords))
                {
                    Select(oRun.Start, oRun.Length);
                    ApplyStyle(oRun.Style, false);
                }

                if (m_bIsBraceMatching && iSelLength == 0)
                    LightBraces(sText, iSelStart);
            }
            finally
            {
                Select(iSelStart, iSelLength);
                m_bStyling = false;
            }
        }

        // the default style sets both colours; the others change only what they name
        private void ApplyStyle(string sName, bool bDefault)
        {
            Style oStyle;
            m_oConfigurationManager.Styles.TryGetValue(sName, out oStyle);
            if (oStyle == null)
                oStyle = new Style();

            if (!oStyle.ForeColor.IsEmpty || bDefault)
                SelectionColor = oStyle.ForeColor.IsEmpty ? ForeColor : oStyle.ForeColor;
            if (!oStyle.BackColor.IsEmpty || bDefault)
                SelectionBackColor = oStyle.BackColor.IsEmpty ? BackColor : oStyle.BackColor;
        }

        private void LightBraces(string sText, int iCaret)
        {
            int iBrace = -1;
            if (iCaret < sText.Length && "()[]{}".IndexOf(sText[iCaret]) >= 0)
                iBrace = iCaret;
            else if (iCaret > 0 && iCaret <= sText.Length && "()[]{}".IndexOf(sText[iCaret - 1]) >= 0)
                iBrace = iCaret - 1;
            if (iBrace < 0)
                return;

            int iMatch = BraceMatch(sText, iBrace);
            Select(iBrace, 1);
            ApplyStyle(iMatch < 0 ? "BRACEBAD" : "BRACELIGHT", false);
            if (iMatch >= 0)
            {
                Select(iMatch, 1);
                ApplyStyle("BRACELIGHT", false);
            }
        }

        private static int BraceMatch(string sText, int iPos)
        {
            const string sOpen = "([{";
            const string sClose = ")]}";
            char c = sText[iPos];
            bool bForward = sOpen.IndexOf(c) >= 0;
            char cPartner = bForward ? sClose[sOpen.IndexOf(c)] : sOpen[sClose.IndexOf(c)];
            int iStep = bForward ? 1 : -1;
            int iDepth = 0;
            // This loop counts every brace of the pair, including braces inside quotes, whereas
            // Scintilla's brace matching pairs only braces that have the same style as the
            // starting one.
            for (int i = iPos; i >= 0 && i < sText.Length; i += iStep)
            {
                if (sText[i] == c)
                    iDepth++;
                else if (sText[i] == cPartner && --iDepth == 0)
                    return i;
            }
            return -1;
        }
    }

    public class Scrolling
    {
        private Scintilla m_oOwner;
        private int m_iHorizontalWidth;

        internal Scrolling(Scintilla oOwner)
        {
            m_oOwner = oOwner;
        }

        // width in pixels the horizontal scroll bar scrolls over
        public int HorizontalWidth
        {
            get { return m_iHorizontalWidth; }
            // The width is only stored, and the RichTextBox's scroll range does not follow it. In
            // ScintillaNET it sets the width that Scintilla's horizontal scroll bar covers.
            set { m_iHorizontalWidth = value; }
        }

        public ScrollBars ScrollBars
        {
            get
            {
                switch (m_oOwner.ScrollBars)
                {
                    case RichTextBoxScrollBars.Both:
                    case RichTextBoxScrollBars.ForcedBoth:
                        return ScrollBars.Both;
                    case RichTextBoxScrollBars.Horizontal:
                    case RichTextBoxScrollBars.ForcedHorizontal:
                        return ScrollBars.Horizontal;
                    case RichTextBoxScrollBars.Vertical:
                    case RichTextBoxScrollBars.ForcedVertical:
                        return ScrollBars.Vertical;
                }
                return ScrollBars.None;
            }
            set
            {
                switch (value)
                {
                    case ScrollBars.Both:
                        m_oOwner.ScrollBars = RichTextBoxScrollBars.Both;
                        break;
                    case ScrollBars.Horizontal:
                        m_oOwner.ScrollBars = RichTextBoxScrollBars.Horizontal;
                        break;
                    case ScrollBars.Vertical:
                        m_oOwner.ScrollBars = RichTextBoxScrollBars.Vertical;
                        break;
                    default:
                        m_oOwner.ScrollBars = RichTextBoxScrollBars.None;
                        break;
                }
            }
        }
    }

    public class LineWrapping
    {
        private Scintilla m_oOwner;

        internal LineWrapping(Scintilla oOwner)
        {
            m_oOwner = oOwner;
        }

        public LineWrappingMode Mode
        {
            get { return m_oOwner.WordWrap ? LineWrappingMode.Word : LineWrappingMode.None; }
            set { m_oOwner.WordWrap = value == LineWrappingMode.Word; }
        }
    }
}
