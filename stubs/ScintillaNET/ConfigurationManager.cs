// Stands in for ScintillaNET.ConfigurationManager of ScintillaNET 2.x (not served). Reads the
// language named by Language from the file at CustomLocation, in ScintillaNET's own form:
// <ScintillaNET><Language Name="..."><Lexer LexerName="..."><Keywords List="0">...</Keywords></Lexer>
// <Styles><Style Name="WORD" ForeColor="Blue" BackColor="..."/></Styles></Language></ScintillaNET>
// Of a style only its colours are read (see Scintilla.Colourise).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml;

namespace ScintillaNET
{
    public class ConfigurationManager
    {
        private Scintilla m_oOwner;
        private string m_sCustomLocation;
        private string m_sLanguage;

        internal string LexerName;
        internal List<string> Keywords = new List<string>();
        internal Dictionary<string, Style> Styles = new Dictionary<string, Style>(StringComparer.OrdinalIgnoreCase);

        internal ConfigurationManager(Scintilla oOwner)
        {
            m_oOwner = oOwner;
        }

        public string CustomLocation
        {
            get { return m_sCustomLocation; }
            set { m_sCustomLocation = value; }
        }

        public string Language
        {
            get { return m_sLanguage; }
            set { m_sLanguage = value; }
        }

        // throws when the file cannot be read or holds no such language
        public void Configure()
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.XmlResolver = null;
            oDoc.Load(m_sCustomLocation);

            XmlElement oLang = null;
            foreach (XmlElement oNode in oDoc.SelectNodes("/ScintillaNET/Language"))
            {
                if (String.Equals(oNode.GetAttribute("Name"), m_sLanguage, StringComparison.OrdinalIgnoreCase))
                    oLang = oNode;
            }
            if (oLang == null)
                throw new ApplicationException("Language " + m_sLanguage + " not found in " + m_sCustomLocation);

            List<string> oKeywords = new List<string>();
            Dictionary<string, Style> oStyles = new Dictionary<string, Style>(StringComparer.OrdinalIgnoreCase);
            XmlElement oLexer = (XmlElement)oLang.SelectSingleNode("Lexer");
            foreach (XmlElement oKw in oLang.SelectNodes("Lexer/Keywords"))
            {
                int iList = Convert.ToInt32(oKw.GetAttribute("List"));
                while (oKeywords.Count <= iList)
                    oKeywords.Add("");
                oKeywords[iList] = oKw.InnerText;
            }
            foreach (XmlElement oSt in oLang.SelectNodes("Styles/Style"))
            {
                Style oStyle = new Style();
                if (oSt.HasAttribute("ForeColor"))
                    oStyle.ForeColor = ColorTranslator.FromHtml(oSt.GetAttribute("ForeColor"));
                if (oSt.HasAttribute("BackColor"))
                    oStyle.BackColor = ColorTranslator.FromHtml(oSt.GetAttribute("BackColor"));
                oStyles[oSt.GetAttribute("Name")] = oStyle;
            }

            LexerName = oLexer == null ? "" : oLexer.GetAttribute("LexerName");
            Keywords = oKeywords;
            Styles = oStyles;
            m_oOwner.Colourise();
        }
    }

    internal class Style
    {
        public Color ForeColor = Color.Empty;
        public Color BackColor = Color.Empty;
    }
}
