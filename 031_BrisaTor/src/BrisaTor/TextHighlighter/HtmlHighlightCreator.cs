/*
 * Produces HTML highlighting for the base creator: each format section opens with a span whose
 * inline CSS sets weight, text color and background, and closes with a plain span end tag, while
 * the text runs between them are HTML-encoded only when the constructor flag asks for it.
 */
using System;
using System.Drawing;
using System.Net;

namespace BrisaTor.TextHighlighter
{
    class HtmlHighlightCreator : GenericHighlightCreator
    {
      private bool m_bDoEncode;

      public HtmlHighlightCreator(bool bDoEncode)
      {
        m_bDoEncode = bDoEncode;
      }

      protected override void getFormatStart(GenericFormatSection oFormat, out string sText, out int iMethod)
      {
          // Bold, red on white gives font-weight: bold; color: rgb(255,0,0); background-color:
          // rgb(255,255,255).
          sText = String.Format("<span style=\"font-weight: {0}; color: {1}; background-color: {2};\">", 
              (oFormat.oFormatter.bBold? "bold" : "normal"), 
              getCssColor(oFormat.oFormatter.oForeColor), 
              getCssColor(oFormat.oFormatter.oBackColor));
 
          iMethod = 0;
      }

      protected override void getFormatEnd(GenericFormatSection oFormat, out string sText, out int iMethod)
      {
        sText = @"</span>";
        iMethod = 0;
      }    

      // text garantueed to not be null
      protected override String formatHighlightedTextManual(string sText)
      {
        sText = base.formatHighlightedTextManual(sText);
        if(!m_bDoEncode)
          return sText;

        // Only text runs pass through here, never the tags, so span markup stays intact while a <
        // in the text becomes an entity.
        return WebUtility.HtmlEncode(sText);
      }

      // text garantueed to not be null
      protected override String formatNonHighlightedTextManual(string sText)
      {
        sText = base.formatNonHighlightedTextManual(sText);
        if (!m_bDoEncode)
          return sText;

        return WebUtility.HtmlEncode(sText);
      }

      private string getCssColor(Color oC)
      {
        // Alpha is dropped.
        return String.Format("rgb({0},{1},{2})", oC.R, oC.G, oC.B);
      }
    }
}
