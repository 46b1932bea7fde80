using System;

namespace BrisaTor
{
  // class will manage applications-xml protocol
  class MyXml
  {
    // the document itself
    protected System.Xml.XmlDocument m_oDoc = new System.Xml.XmlDocument();
    /// <summary>
    /// The root element is always named RN; tables are its child elements.
    /// </summary>
    protected System.Xml.XmlNode m_oRootNde;    /* always says RN */
    protected System.Xml.XmlNode m_oActRow;     /* active row of the active table */
    /// <summary>
    /// Rows are cloned from this template, so attributes must be added before addNew to appear in
    /// the rows.
    /// </summary>
    protected System.Xml.XmlNode m_oTabAttr;    /* tag V row exists only one per table     */
    protected System.Xml.XmlNode m_oActTab;     /* active table, attributes are V's inside */
    public bool EOF;

    public MyXml()
    {
      m_oRootNde = m_oDoc.CreateNode(System.Xml.XmlNodeType.Element, "RN", "");
      m_oDoc.AppendChild(m_oRootNde);
    }

    /// <summary>
    /// The new table has no rows; setValue can only be used after addNew.
    /// </summary>
    public System.Xml.XmlNode addTable(string sTblName)
    {
      m_oActRow = null;
      m_oActTab = m_oDoc.CreateNode(System.Xml.XmlNodeType.Element, sTblName, "");
      m_oRootNde.AppendChild(m_oActTab);

      // user can addd attributes from now on
      m_oTabAttr = m_oDoc.CreateNode(System.Xml.XmlNodeType.Element, "V", "");
      EOF = true;
      return m_oActTab;
    }

    /// <summary>
    /// sets a given table as the active table, only after this
    /// calls to setValue may be done. tables are identified by
    /// their lowercased name - responds to case-insens call
    /// </summary>
    /// <param name="sTblName"></param>
    public System.Xml.XmlNode setTable(string sTblName)
    {
      // already active ?
      if (m_oActTab != null && m_oActTab.Name == sTblName.ToLower())
      {
        moveFirst();
        return m_oActTab;
      }

      // no, search and activate
      for (System.Xml.XmlNode n = m_oRootNde.FirstChild; n != null; n = n.NextSibling)
      {
        // search ignores case
        if (n.Name.ToLower() == sTblName.ToLower())
        {
          m_oActTab = n;
          m_oActRow = m_oActTab.FirstChild;
          this.chkEof();

          // preserve attribute signature to support addNew as well
          m_oTabAttr = m_oDoc.CreateNode(System.Xml.XmlNodeType.Element, "V", "");

          if (!EOF)
          {
            System.Xml.XmlAttribute oAttr;

            for (short i = 0; i < m_oActRow.Attributes.Count; i++)
            {
              oAttr = (System.Xml.XmlAttribute)m_oDoc.CreateNode(System.Xml.XmlNodeType.Attribute, m_oActRow.Attributes.Item(i).Name, "");
              ((System.Xml.XmlElement)m_oTabAttr).Attributes.SetNamedItem(oAttr);
            }
          }// end if

          return m_oActTab;
        }
      }

      // error, named element not found
      m_oActTab = null;
      this.chkEof();
      return null;
    }

    public void addAttribute(string sAtbName)
    {
      System.Xml.XmlAttribute oAtb = (System.Xml.XmlAttribute)m_oDoc.CreateNode(System.Xml.XmlNodeType.Attribute, sAtbName, "");
      ((System.Xml.XmlElement)m_oTabAttr).Attributes.SetNamedItem(oAtb);
    }

    public void addNew()
    {
      m_oActRow = m_oTabAttr.CloneNode(true);
      m_oActTab.AppendChild(m_oActRow);
    }

    public void moveFirst()
    {
      m_oActRow = m_oActTab.FirstChild;
      this.chkEof();
    }

    public void moveNext()
    {
      m_oActRow = m_oActRow.NextSibling;
      this.chkEof();
    }

    private void chkEof()
    {
      if (m_oActRow == null)
      {
        EOF = true;
        return;
      }
      EOF = false;
    }

    public void setValue(string sAtbName, string sVal)
    {
      // Throws if the attribute is not in the row's template, or if there is no active row.
      m_oActRow.Attributes.GetNamedItem(sAtbName).Value = sVal;
    }

    public void setValue(string sAtbName, long lVal)
    {
      System.Xml.XmlNode n = m_oActRow.Attributes.GetNamedItem(sAtbName);
      n.Value = lVal.ToString();
    }

    public string getValue(string sAtbName)
    {
      string sVal = "";
      try
      {
        // A missing attribute or row gives an empty string, not an error.
        sVal = m_oActRow.Attributes.GetNamedItem(sAtbName).Value;
      }
      catch
      {
        return "";
      }
      return sVal;
    }

    public long getIntValue(string sAtbName)
    {
      long lVal = 0;
      // A value that does not parse gives 0.
      Int64.TryParse(getValue(sAtbName), out lVal);
      return lVal;
    }

    public System.Xml.XmlNode tableNode()
    {
      return m_oActTab;
    }

    public string getSource()
    {
      return m_oDoc.InnerXml;
    }

    public bool setSource(string sXmlSrc)
    {
      try
      {
        m_oDoc.XmlResolver = null;
        m_oDoc.LoadXml(sXmlSrc);
        m_oRootNde = m_oDoc.DocumentElement;
        m_oActRow = null;
        m_oActTab = null;
        return true;
      }
      catch
      {
        // A parse failure is thrown again with the whole source text as the message.
        throw new Exception(sXmlSrc);
      }
    }


  }
}
