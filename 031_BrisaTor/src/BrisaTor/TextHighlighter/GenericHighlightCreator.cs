using System;
using System.Collections.Generic;
using System.Text;
using SipQueryParserLib;

namespace BrisaTor.TextHighlighter
{
  /// <summary>
  /// Collects formatted spans over one plain text, and turns them into output through the start and
  /// end markup of the derived class.
  /// </summary>
  abstract class GenericHighlightCreator
  { 
    protected List<GenericFormatSection> m_oFormats = new List<GenericFormatSection>();
    public string sPlainText; // plain text, used to create references

    #region abstract methods

    protected abstract void getFormatStart(GenericFormatSection oFormat, out string sText, out int iMethod);
    protected abstract void getFormatEnd(GenericFormatSection oFormat, out string sText, out int iMethod);

    #endregion

    #region virtual methods

    // string format method, use
    // 0 - preserves whitespace
    // 1 - format with ... replace \n with \rtf(wordwrap)
    // 2 - format with <br/> replace \n with <br/>

    protected virtual void getHighlightedTextMethod(out int iMethod)
    {
      iMethod = 0;
    }

    protected virtual void getNonHightlightedTextMethod(out int iMethod)
    {
      iMethod = 0;
    }

    // manual text format functions
    protected virtual String formatHighlightedTextManual(string sText)
    {
      return sText;
    }

    protected virtual String formatNonHighlightedTextManual(string sText)
    {
      return sText;
    }

    #endregion

    public string result
    {
      get
      {
        // Every line feed becomes an RTF paragraph mark, even in the HTML creator; a CR before it
        // is left in place.
        string sResult = applyFormats();

        // insert header formatted ... end footer at the end
        char cNL = Convert.ToChar(10);
        StringBuilder sOut = new StringBuilder();
        sOut.Append(getHeader());
        sOut.Append(sResult.Replace(cNL.ToString(), @"\par "));
        sOut.Append(getFooter());

        // return sOut = header formatted/encoded ... footer fomatted/encoded
        return sOut.ToString();
      }
    }

    #region Public interface
    
    // specify a format on a section
    public void applyFormat(int iPos, int iLen, GenericHighlightTerm oTerm)
    {
      GenericFormatSection oRef = new GenericFormatSection();
      oRef.iPos = iPos;
      oRef.iLen = iLen;
      oRef.oFormatter = oTerm;
      // Sections are only stored here; overlaps are resolved when the result is read.
      m_oFormats.Add(oRef);
    }

    #endregion

    #region derivation interface

    protected virtual String getHeader()
    {
      return "";
    }

    protected virtual String getFooter()
    {
      return "";
    }

    #endregion

    #region helpers
    private string applyFormats()
    {
      string sText = sPlainText;

      // With no sections the plain text is returned with no encoding applied.
      if(m_oFormats.Count == 0)
        return sText;

      int iLen = sText.Length;

      // The output is built with the external string builder; method codes 0, 1 and 2 choose how
      // each piece is encoded, as listed above.
      HolyString oHolyStringGen = new HolyStringClass();
      oHolyStringGen.initHoliness(1);
      
      GenericFormatSection oRef;
      List<GenericFormatSection> oFormats = finalizeFormats();      
      string sFormatStart;
      string sFormatEnd;
      int iMethodStart;
      int iMethodEnd;

      int iIndex = 0;
      int iCount = oFormats.Count;
      // Each section adds four pieces: trailing plain text, end markup, highlighted text and start
      // markup.
      string[] asTexts = new string[iCount*4];
      int[] aiMethods = new int[iCount*4];
      int iHighlightedTextFormatMethod = 0;
      int iNonHighlightedTextFormatMethod = 0;
      string sFinalResult = "";
            
      getHighlightedTextMethod(out iHighlightedTextFormatMethod);
      getNonHightlightedTextMethod(out iNonHighlightedTextFormatMethod);

      // Sections are walked from last to first; pieces are taken from the right and added in
      // reverse, and iLen tracks the left edge already used.
      for (int i = iCount - 1; i >=0; i--)
       {        
              oRef = oFormats[i];

        getFormatStart(oRef, out sFormatStart, out iMethodStart);                        
        getFormatEnd(oRef, out sFormatEnd, out iMethodEnd);
          // highlighted down
          if (oRef.iPos + oRef.iLen > iLen)
            oRef.iLen = iLen - oRef.iPos;

          // preserve up text          
          asTexts[iIndex] = this.formatNonHighlightedTextManual(sText.Substring(oRef.iPos + oRef.iLen, iLen - (oRef.iPos + oRef.iLen)));
          aiMethods[iIndex] = iNonHighlightedTextFormatMethod;
          iIndex ++;
          asTexts[iIndex] = sFormatEnd;
          aiMethods[iIndex] = iMethodEnd;
          iIndex ++;
          
          // highlighted text
          asTexts[iIndex] = this.formatHighlightedTextManual(sText.Substring(oRef.iPos, oRef.iLen));
          aiMethods[iIndex] = iHighlightedTextFormatMethod;
          iIndex ++;
          asTexts[iIndex] = sFormatStart;
          aiMethods[iIndex] = iMethodStart;
          iIndex ++;
          
      
          // now cursor is before highlighted section, continue with text from above
          iLen = oRef.iPos;
            
        }
      System.Array aTexts = asTexts;
      System.Array aMethods = aiMethods;
      oHolyStringGen.multiAppend(ref aTexts, ref aMethods);
      // The plain text before the first section is added last.
      oHolyStringGen.append(this.formatNonHighlightedTextManual(sText.Substring(0, iLen)), iNonHighlightedTextFormatMethod);

      oHolyStringGen.result(ref sFinalResult);

      return sFinalResult;     
    }


    // get a sorted list of non-overlaped formats 
    // with nested ones having priority
    private List<GenericFormatSection> finalizeFormats()
    {      
      // get format list
      List<GenericFormatSection> oOutFormats = new List<GenericFormatSection>();
      long lMinAddedPos = long.MaxValue;
      
      // sort formats by formatted section end index
      m_oFormats.Sort(new GenericFormatSectionComparer());
      
      // go backwards
      for (int i = m_oFormats.Count - 1; i >= 0; i--)       
      {
        // The returned index can be lower than i, so spans already handled as nested are skipped.
        i = this.appendWithIncluded(i, ref oOutFormats, ref lMinAddedPos);
      }

      // text formatting must be done also left to right 
      // meaning the formatting section could be split 
      // as start: s1 s2 s3 end: e1 e2 e3 - original term
      // becomes: s1 s2 s3 | s1 e3 | s1 e2 | s1 e1 | e1
      oOutFormats.Sort(new GenericFormatSectionComparer());
      return oOutFormats;
    }
    
    // append a format s. t. there are no overlapping or 
    // fully nested formats in the output.
    // if a nested term is found - split it and format 
    // the outer ones as well
    private int appendWithIncluded(int i, ref List<GenericFormatSection> oOutFormats, ref long lMinAddedPos)
    {
      int ii;
      int iSmallest = 0;
      GenericFormatSection oInner;
      GenericFormatSection oNext;
      GenericFormatSection oAppender = null;

      oNext = m_oFormats[i];
      
      // prefix until not included format found
      for(ii = i - 1; ii >= 0; ii--)
      {                
        oInner = m_oFormats[ii];
           // Sorting by end means a lower index that starts before oNext's start is not nested in it;
           // the scan stops there.
           if (oInner.iPos < oNext.iPos)
             ii = 0;
           else
           {
            // update adresses if lowers reached condition - otherwise term is included, skipped
            // here there is a special case: if a term eq to or shorter than the nested one is found
            // return cursor directly and continue. returned cursor not ++ before returning
            if (oInner.iEnd == oNext.iEnd && oInner.iPos == oNext.iPos)
              return i;

            // prefix is created for the first nested not the last (deepest)
            GenericFormatSection oPrefix = new GenericFormatSection();

              // Example: outer 0-10 and inner 3-6 give a prefix from 6 to 10 for the outer span.
              oPrefix.iPos = oInner.iEnd;
              oPrefix.iLen = oNext.iLen - (oPrefix.iPos - oNext.iPos);
              oPrefix.oFormatter = oNext.oFormatter;

              // no zero length formats (avoid sequence "\cf1 \highlight0  text)
              if (oPrefix.iLen > 0)
              {
                oOutFormats.Add(oPrefix);
                lMinAddedPos = Math.Min(lMinAddedPos, (long)oNext.iPos);
              }

              // Recurses so that spans nested deeper are split first; the returned index continues
              // this scan.
              ii = this.appendWithIncluded(ii, ref oOutFormats, ref lMinAddedPos);
              iSmallest = ii;
              oAppender = m_oFormats[iSmallest];
            }
           
      }

      // no nested terms found, just append term
      if (oAppender == null)
      {
        oOutFormats.Add(oNext);
        lMinAddedPos = Math.Min(lMinAddedPos, (long)oNext.iPos);
        return i;
      }

      // if lower than smallest-append if not, break                     
      if(lMinAddedPos < oNext.iPos)
      {
        return iSmallest;
      }
                
      // no return - need to completely terminate the while loop, no more none-overlapping terms inside
      // will need to "replace" the state of the smallest child, switch to another variable for smallest                    
      GenericFormatSection oSuffix = new GenericFormatSection();
      oSuffix.iPos = oNext.iPos;
      // The leading piece runs from the outer start to the innermost nested start, for example 0-3
      // in the case above.
      oSuffix.iLen = oAppender.iPos - oNext.iPos;
      oSuffix.oFormatter = oNext.oFormatter;

      // no zero length formats (avoid sequence "\cf1 \highlight0  text)
      if (oSuffix.iLen > 0)
        {
        oOutFormats.Add(oSuffix);
        lMinAddedPos = Math.Min(lMinAddedPos, (long)oNext.iPos);
      }
      
      return iSmallest;                
    }
    #endregion
    }
}
