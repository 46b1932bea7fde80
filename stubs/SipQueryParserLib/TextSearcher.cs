// Stands in for SipQueryParserLib.TextSearcher, the term searcher of the SipQueryParser COM
// component (not to be had here). Only what BrisaTor calls: initText, then search with a request
// <RN><terms><V typ="wc" data="term"/>...</terms></RN>, answered with
// <result><term data="term"><hit ws wl hs hl/>...</term>...</result> and a result type of 1.
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

namespace SipQueryParserLib
{
    public class TextSearcher
    {
        private string m_sText = "";

        // the text all following searches run on
        public void initText(string sText)
        {
            m_sText = sText;
        }

        // iResultType is 1 when the request was read and searched, 0 when it could not be read
        public void search(string sRequestXml, ref string sResultXml, ref int iResultType)
        {
            XmlDocument oReq = new XmlDocument();
            oReq.XmlResolver = null;
            try
            {
                oReq.LoadXml(sRequestXml);
            }
            catch (XmlException)
            {
                sResultXml = "";
                iResultType = 0;
                return;
            }

            XmlDocument oRes = new XmlDocument();
            XmlElement oRoot = oRes.CreateElement("result");
            oRes.AppendChild(oRoot);

            foreach (XmlNode oV in oReq.SelectNodes("/RN/terms/V"))
            {
                XmlAttribute oData = oV.Attributes["data"];
                if (oData == null)
                    continue;

                // the term is named as it was asked, so the caller finds its own term again
                XmlElement oTerm = oRes.CreateElement("term");
                oTerm.SetAttribute("data", oData.Value);
                oRoot.AppendChild(oTerm);

                Regex oRx = wildcardRegex(oData.Value);
                if (oRx == null)
                    continue;

                foreach (System.Text.RegularExpressions.Match oM in oRx.Matches(m_sText))
                {
                    // a hit always covers whole words, so word and hit spans are the same
                    XmlElement oHit = oRes.CreateElement("hit");
                    oHit.SetAttribute("ws", oM.Index.ToString());
                    oHit.SetAttribute("wl", oM.Length.ToString());
                    oHit.SetAttribute("hs", oM.Index.ToString());
                    oHit.SetAttribute("hl", oM.Length.ToString());
                    oTerm.AppendChild(oHit);
                }
            }

            sResultXml = oRes.OuterXml;
            iResultType = 1;
        }

        // a wildcard term: words apart by blanks, * for any letters, ? for one letter;
        // +, - and quotes are dropped; case is ignored; null for a term with no words
        private static Regex wildcardRegex(string sTerm)
        {
            List<string> oWords = new List<string>();
            foreach (string sWord in sTerm.Replace("\"", " ").Split(new char[] { ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string sW = sWord.TrimStart('+', '-');
                if (sW.Length == 0)
                    continue;
                oWords.Add(Regex.Escape(sW).Replace(@"\*", @"\w*").Replace(@"\?", @"\w"));
            }
            if (oWords.Count == 0)
                return null;

            return new Regex(@"(?<!\w)" + String.Join(@"\W+", oWords.ToArray()) + @"(?!\w)",
                RegexOptions.IgnoreCase | RegexOptions.CultureInvariant);
        }
    }
}
