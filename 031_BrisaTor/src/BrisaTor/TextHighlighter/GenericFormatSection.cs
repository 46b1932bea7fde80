using System.Collections.Generic;

namespace BrisaTor.TextHighlighter
{
  /// <summary>
  /// A span of the plain text together with the term whose format covers it.
  /// </summary>
  class GenericFormatSection
  {
    public int iPos;
    public int iLen;

    // end index, not included
    public int iEnd
    {
      get
      {
        return iPos + iLen;
      }
    }

    // formatting specs derived instance
    public GenericHighlightTerm oFormatter;

  }

  /// <summary>
  /// Sorts by end index ascending, then by length ascending, so for equal ends the inner
  /// (later-starting) span comes first.
  /// </summary>
  class GenericFormatSectionComparer : Comparer<GenericFormatSection>
  {
    // need to compute end indexes, not only begining ones 
    // allows us to pick elements in sorted array by 
    // following a single rule (e.g. picking only 
    // elements with pos < some value)
    public override int Compare(GenericFormatSection x, GenericFormatSection y)
    {
      if (x.iEnd > y.iEnd)
        return 1;
      if (x.iEnd < y.iEnd)
        return -1;
      if (x.iLen < y.iLen)
        return -1;
      if (x.iLen > y.iLen)
        return 1;
      return 0;
    }
  }
}
