using System;
using System.Text;
using System.Collections.Generic;
using BrisaTor.TextHighlighter;

namespace BrisaTor.TextHighlighter
{
  class RtfHighlightCreator : GenericHighlightCreator
  {
    // default formatting
    string m_sDefFont;
    /// <summary>
    /// Example: 8.5 becomes \fs17 in the header, because RTF measures font size in half points.
    /// </summary>
    float m_fDefSize; // size is in fonthalfspoints in rtf, not picapoints style

    List<RtfColor> m_oColorIndex = new List<RtfColor>();

    RtfColor m_oDefForeColor;
    RtfColor m_oDefBackColor;

    public RtfHighlightCreator()
    {
      m_sDefFont = "MS Sans Serif";
      // The font name is written straight into the font table.
      m_fDefSize = 8.5f;  // from float to what produces nice fonts in word and wordpad

      m_oDefForeColor = new RtfColor();
      m_oDefForeColor.Init(0, 0, 0);   // if defailt nothing set

      m_oDefBackColor = new RtfColor();
      m_oDefBackColor.Init(255, 255, 255);

      // The defaults take colour table entries 1 and 2; the table starts with an empty entry 0,
      // which is why \cf1 means black.
      m_oColorIndex.Add(m_oDefForeColor);
      m_oColorIndex.Add(m_oDefBackColor);
    }

    // do formatting within
    protected override void getHighlightedTextMethod(out int iMethod)
    {
      // must be tested this way, Gimp rtf importer cut off everything that followed
      // an explicit \par code
      iMethod = 1;
    }

    protected override void getNonHightlightedTextMethod(out int iMethod)
    {
      // must be tested this way, Gimp rtf importer cut off everything that followed
      // an explicit \par code
      iMethod = 1;
    }

    protected override String getHeader()
    {
      StringBuilder sHeader = new StringBuilder();      

      // no rtf specific encoding needed - all ansi
      // all encoding done as part of applyFormats


      // half Font point size
      long iDefSize = (long)(m_fDefSize * 2);
                  
      // The header is built only when the result is read, after getFormatStart has added every
      // colour, so all indices are already in the table.
      sHeader.Append(@"{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fcharset0 " + m_sDefFont + ";}}\n{\\colortbl ");

      foreach (RtfColor oClr in m_oColorIndex)
      {
        sHeader.Append(';');
        sHeader.Append(oClr.rtf);
      }
      sHeader.Append(";}\n\\viewkind4\\uc1\\pard\\cf1\\lang1033\\f0\\fs");
      sHeader.Append(iDefSize.ToString());
      sHeader.Append(" \n");

      return sHeader.ToString();
    }

    protected override String getFooter()
    {
      return " }";
    }

    protected override void getFormatStart(GenericFormatSection oFormat, out string sText, out int iMethod)
    {
      // rtf is very simple in this area as long as implemented styles are preset in header
      // however support for colors is more complex, build a color index on the fly
      int iForeColIdx;
      int iBackColIdx;

      iForeColIdx = this.ColorIndex(RtfColor.fromColor(oFormat.oFormatter.oForeColor));
      // A white background maps to index 2, not 0; getFormatEnd's \highlight0 resets it to no
      // highlight.
      iBackColIdx = this.ColorIndex(RtfColor.fromColor(oFormat.oFormatter.oBackColor));

      StringBuilder sFormat = new StringBuilder();
      sFormat.Append("\\cf");
      sFormat.Append(iForeColIdx.ToString());
      sFormat.Append("\\highlight");
      sFormat.Append(iBackColIdx.ToString());
      if (oFormat.oFormatter.bBold)
      {
        sFormat.Append("\\b");
      }
      sFormat.Append(" ");
      sText = sFormat.ToString();
      iMethod = 0;


      // 1 font kind and 1 size only - to reduce rtf file size
      // fore- and backcolor, bold combinations determined
      // dynamically based on what is highlighted
    }

    protected override void getFormatEnd(GenericFormatSection oFormat, out string sText, out int iMethod)
    {
      // set back to previous encoding, do not use nested brackets - otherwise 
      // do something with internal section-stack
      sText = (oFormat.oFormatter.bBold ? @"\b0" : "") + @"\highlight0\cf1 ";
      iMethod = 0;
    }

    private int ColorIndex(RtfColor color)
    {
      if (!m_oColorIndex.Contains(color))
      {
        m_oColorIndex.Add(color);
      }
      // Plus one because entry 0 of the RTF colour table is the empty default.
      return m_oColorIndex.IndexOf(color) + 1;
    }
  }

  /// <summary>
  /// Compared by value so ColorIndex reuses a table entry for equal colours. GetHashCode is not
  /// overridden, so this is not suitable as a hash key.
  /// </summary>
  class RtfColor : IEquatable<RtfColor>
  {
    public byte R;
    public byte G;
    public byte B;

    public void Init(byte nR, byte nG, byte nB)
    {
      R = nR;
      G = nG;
      B = nB;
    }

    public void copy(RtfColor oColor)
    {
      R = oColor.R;
      G = oColor.G;
      B = oColor.B;
    }

    public string rtf
    {
      get
      {
        StringBuilder oBuf = new StringBuilder();
        oBuf.Append(@"\red");
        oBuf.Append(R);
        oBuf.Append(@"\green");
        oBuf.Append(G);
        oBuf.Append(@"\blue");
        oBuf.Append(B);
        return oBuf.ToString();
      }
    }

    /// <summary>
    /// Reads a Windows-style value with red in the lowest byte; for example 0x0000FF gives red 255.
    /// </summary>
    public static RtfColor fromInt32(long lColor)
    {
      RtfColor oColor = new RtfColor();
      oColor.R = (byte)(lColor % 256);
      lColor = lColor / 256;
      oColor.G = (byte)(lColor % 256);
      lColor = lColor / 256;
      oColor.B = (byte)(lColor % 256);
      return oColor;
    }

    public static RtfColor fromColor(System.Drawing.Color color)
    {
      RtfColor oColor = new RtfColor();
      oColor.R = color.R;
      oColor.G = color.G;
      oColor.B = color.B;
      return oColor;
    }

    public bool Equals(RtfColor other)
    {
      return (R == other.R && G == other.G && B == other.B);
    }
  }
}
