// Stands in for SipQueryParserLib.HolyString / HolyStringClass, the string builder of the
// SipQueryParser COM component (not to be had here). Only what BrisaTor calls. Pieces are
// appended from the end of the text towards its start, so result gives them last-appended first.
// Each piece is encoded by its method: 0 as it is, 1 for RTF (\ { } escaped, other than ASCII as
// \'hh or \uN?), 2 for HTML (encoded, line feeds as <br/>).
using System;
using System.Collections.Generic;
using System.Text;

namespace SipQueryParserLib
{
    public interface HolyString
    {
        void initHoliness(int iMode);
        void append(string sText, int iMethod);
        void multiAppend(ref Array aTexts, ref Array aMethods);
        void result(ref string sResult);
    }

    public class HolyStringClass : HolyString
    {
        private List<string> m_oPieces = new List<string>();

        // starts a new, empty text (the callers pass mode 1)
        public void initHoliness(int iMode)
        {
            m_oPieces.Clear();
        }

        public void append(string sText, int iMethod)
        {
            m_oPieces.Add(encode(sText, iMethod));
        }

        public void multiAppend(ref Array aTexts, ref Array aMethods)
        {
            for (int i = 0; i < aTexts.Length; i++)
                append((string)aTexts.GetValue(i), Convert.ToInt32(aMethods.GetValue(i)));
        }

        public void result(ref string sResult)
        {
            StringBuilder oOut = new StringBuilder();
            for (int i = m_oPieces.Count - 1; i >= 0; i--)
                oOut.Append(m_oPieces[i]);
            sResult = oOut.ToString();
        }

        private static string encode(string sText, int iMethod)
        {
            if (iMethod == 1)
            {
                StringBuilder oOut = new StringBuilder();
                foreach (char c in sText)
                {
                    if (c == '\\' || c == '{' || c == '}')
                        oOut.Append('\\').Append(c);
                    else if (c < 128)
                        oOut.Append(c);
                    else if (c < 256)
                        oOut.Append("\\'").Append(((int)c).ToString("x2"));
                    else
                        oOut.Append("\\u").Append((int)(short)c).Append('?');
                }
                return oOut.ToString();
            }
            if (iMethod == 2)
                return System.Net.WebUtility.HtmlEncode(sText).Replace("\n", "<br/>");
            return sText;
        }
    }
}
