using System;
using System.Collections.Generic;
using System.Drawing;

namespace BrisaTor.TextHighlighter
{
    /// <summary>
    /// Holds one search term with its formatting; oHits is refilled from every searcher result that
    /// names the term.
    /// </summary>
    class GenericHighlightTerm
    {
        public String sTerm;
        public bool bBold;

        public Color oForeColor;
        public Color oBackColor;
        /// <summary>
        /// Starts empty, so a term that the result never mentions adds no formats.
        /// </summary>
        public List<GenericHighlightHit> oHits;

        public GenericHighlightTerm(String snTerm, bool bnBold, Color onForeColor, Color onBackColor)
        {
            sTerm = snTerm;
            bBold = bnBold;
            oForeColor = onForeColor;
            oBackColor = onBackColor;
            oHits = new List<GenericHighlightHit>();
        }       
    }


    /// <summary>
    /// Word fields give the whole word that holds a hit; Found fields give only the matched part.
    /// Both are character offsets into the plain text.
    /// </summary>
    class GenericHighlightHit
    {
        public int iWordPos;
        public int iWordLen;
        
        public int iFoundPos;
        public int iFoundLen;
    }

  /// <summary>
  /// Runs a search with the external searcher and sends each hit to the creator, which builds the
  /// marked-up output.
  /// </summary>
  class GenericHighlighter
  { 
    private bool m_bMarkWholeWords;

    private SipQueryParserLib.TextSearcher m_oSearcher;
    private GenericHighlightCreator m_oCreator;

    #region methods
    
    public GenericHighlighter(GenericHighlightCreator oCreator, bool bMarkWholeWords)
    {
      // Each highlighter owns its own searcher, and the text is loaded into it on every
      // applyHighlight call.
      m_oSearcher = new SipQueryParserLib.TextSearcher();
      m_oCreator = oCreator;
      m_bMarkWholeWords = bMarkWholeWords;
    }

    /* public interface */
    public string applyHighlight(string sText, Dictionary<string, GenericHighlightTerm> oTerms)
    {      
      string sSearcherResult = "";
      int iResultType = 0;     
      
      m_oSearcher.initText(sText);
      // Only a result type of 1 counts as success; any other value returns the input text
      // unchanged, with no markup and no header.
      m_oSearcher.search(getSearcherXml(oTerms),  ref sSearcherResult, ref iResultType);
      // error - return unchangeed text
      if(iResultType != 1) 
        return sText;

      // Hits must be read before applyHits runs, because applyHits reads the hit list of each
      // term.
      readSearcherResult(sSearcherResult, oTerms);
      return applyHits(sText, oTerms);
    }

    /* protected interface */
    
    /* create highlight info from searcher result xml */
    protected long readSearcherResult(string sXml, Dictionary<string, GenericHighlightTerm> oTerms)
    {
      GenericHighlightTerm oTerm;
      System.Xml.XmlDocument oRes = new System.Xml.XmlDocument();
      // Clearing the resolver stops the parser from fetching external entities or DTDs named in
      // the result.
      oRes.XmlResolver = null;
      System.Xml.XmlNode oTermNode;
      System.Xml.XmlNode oHitNode;
      GenericHighlightHit oHit;
      long iTotalHits = 0;

      if(sXml.Length == 0)
      {
        return 0;
      }      

      // Malformed XML throws here and is not caught.
      oRes.LoadXml(sXml);

      // tries to match search terms with terms created in getSearcherXml()
      // (SqueryParser removes +, - and "" wich causes term != data
      // however allows us to keep a ref to original term)
      for(oTermNode = oRes.SelectSingleNode("/result/term"); oTermNode != null; oTermNode = oTermNode.NextSibling)
      {
        // The data attribute must match a dictionary key exactly; a term the dictionary does not
        // hold throws KeyNotFoundException. Keys are lowercase, while sTerm keeps the case it was
        // given.
        oTerm = oTerms[oTermNode.Attributes.GetNamedItem("data").Value];
        // Replacing the list means a term that appears twice in the result keeps only the hits of
        // its last entry.
        oTerm.oHits = new List<GenericHighlightHit>();

        // ok, the term has hits, iterate each one
        for(oHitNode = oTermNode.SelectSingleNode("hit"); oHitNode != null; oHitNode = oHitNode.NextSibling)
        {
          oHit = new GenericHighlightHit();
          // The walk goes over every following sibling, so the searcher is expected to return only
          // hit elements under a term; a missing attribute throws a NullReferenceException.
          oHit.iWordPos = int.Parse(oHitNode.Attributes.GetNamedItem("ws").Value);
          oHit.iWordLen = int.Parse(oHitNode.Attributes.GetNamedItem("wl").Value);
          oHit.iFoundPos = int.Parse(oHitNode.Attributes.GetNamedItem("hs").Value);
          oHit.iFoundLen = int.Parse(oHitNode.Attributes.GetNamedItem("hl").Value);
          oTerm.oHits.Add(oHit);
          iTotalHits ++;
        }
      }
      return iTotalHits;      
    }

    // create search query - a list of unformatted terms 
    // sit IHSearcher instance was created with stop words 
    // and min term length of 0. 
    // each <sq> term could be a stop word, plus,
    // due to lexicon enhanced expansion, a word like
    // help* may yield several matches: help, helper,
    // helped, helping.
    // therefore use a lookup table to get original terms
    // based on <sq res="term">

    // generating xml terms similar to a thesaurus query with
    // a single word per term.
    // with corresponding attribute value for original term
    protected string getSearcherXml(Dictionary<string, GenericHighlightTerm> oTerms)
    {
      MyXml oXml = new MyXml();
      oXml.addTable("terms");
      oXml.setTable("terms");
      oXml.addAttribute("typ");
      oXml.addAttribute("data");

      // Each term becomes one row with typ "wc"; the order of rows follows the dictionary's
      // enumeration.
      foreach (string sKey in oTerms.Keys)
      {                
          oXml.addNew();
          oXml.setValue("typ", "wc");
          oXml.setValue("data", sKey);        
      }

      return oXml.getSource();
    }

    // derived classes call to add strickground to a string
    protected string applyHits(string sText, Dictionary<string, GenericHighlightTerm> oTerms)
    {    
      // The creator collects sections across calls and is not reset, so one highlighter instance
      // should handle only one text.
      m_oCreator.sPlainText = sText;
      
      foreach(GenericHighlightTerm oTerm in oTerms.Values)
      {
          foreach(GenericHighlightHit oHit in oTerm.oHits)
          {
            // Each hit adds one section; overlapping or nested sections are resolved later in the
            // creator.
            if(m_bMarkWholeWords)
              m_oCreator.applyFormat(oHit.iWordPos, oHit.iWordLen, oTerm);
            else
              m_oCreator.applyFormat(oHit.iFoundPos, oHit.iFoundLen, oTerm);
          }
      }

      // Reading result applies the formats and builds the whole document each time it is read.
      return m_oCreator.result;
    }


    #endregion
  }
}
