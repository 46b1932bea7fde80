/*
 * Builds and reads XML shaped as a root element holding table elements, each holding row elements
 * whose attributes carry the values. Rows are clones of a per-table template element named COL.
 * Writing must therefore go AddTable, then AddAttribute for each column, then AddNew and SetValue
 * for each row. Reading goes SetSource, SetTable, then GetValue and MoveNext while EOF is false.
 * Attribute names are lowercased on every write and lookup. Most errors are swallowed.
 */
using System;
using System.Xml;

namespace InAdmin
{
	class MyXml
	{
		XmlNode rootNde;
		XmlNode actRow, actTab;
		XmlNode tabAttr;
		XmlDocument xDoc = new XmlDocument();
		/// <summary>
		/// Stays true until SetTable or MoveNext lands on an existing row.
		/// </summary>
		public Boolean EOF = true;
		public MyXml()
		{
			rootNde = xDoc.CreateNode(XmlNodeType.Element, "Search", "");
			xDoc.AppendChild(rootNde);
		}

		public XmlNode AddTable(string tabNme)
		{
			XmlNode rt = null;
			try
			{
				actRow = null;
				actTab = xDoc.CreateNode(XmlNodeType.Element, tabNme, "");
				rootNde.AppendChild(actTab);
				tabAttr = xDoc.CreateNode(XmlNodeType.Element, "COL", "");
				EOF = true;
			}
			catch
			{
				rt = null;
			}
			return rt;
		}

		public XmlNode SetTable(string tabNme)
		{
			XmlNode rt = null;
			try
			{
				actTab = rootNde.FirstChild;
				while (actTab != null)
				{
					// The table name match ignores case. The loop does not stop at a match, so if
					// several tables share a name the last one is selected.
					if (actTab.Name.ToLower() == tabNme.ToLower())
					{
						actRow = actTab.FirstChild;
						ChkEOF();
						rt = actTab;
					}
					actTab = actTab.NextSibling;
				}
				actTab = rt;
			}
			catch
			{
				rt = null;
			}
			return rt;
		}

		public void AddAttribute(string atbNme)
		{
			try
			{
				XmlAttribute newAtb = xDoc.CreateAttribute(atbNme.ToLower());
				tabAttr.Attributes.SetNamedItem(newAtb);
			}
			catch
			{
			}
		}

		public void AddNew()
		{
			try
			{
				// The template is cloned at this moment, so an attribute added after AddNew
				// appears only in rows created later.
				actRow = tabAttr.CloneNode(true);
				actTab.AppendChild(actRow);
			}
			catch
			{
			}
		}

		public void MoveNext()
		{
			try
			{
				actRow = actRow.NextSibling;
				ChkEOF();
			}
			catch
			{
			}
		}

		public void SetValue(string atbNme, string val)
		{
			try
			{
				// A name that is not in the template gives a null node, and the value is dropped
				// without notice.
				XmlNode atbVal = actRow.Attributes.GetNamedItem(atbNme.ToLower());
				atbVal.Value = val;
			}
			catch
			{
			}
		}

		public string GetValue(string atbNme)
		{
			string rt = "";
			try
			{
				XmlNode atbVal = actRow.Attributes.GetNamedItem(atbNme.ToLower());
				// Values come back trimmed. A missing row or attribute yields "" rather than an
				// error.
				rt = atbVal.Value.Trim();
			}
			catch
			{
				rt = "";
			}
			return rt;
		}

		public void SetSource(string iXmlStr)
		{
			try
			{
				xDoc.LoadXml(iXmlStr);
				rootNde = xDoc.DocumentElement;
			}
			catch
			{
			}
		}

		public string GetSource()
		{
			string rVal = "";
			try
			{
				rVal = xDoc.OuterXml;
			}
			catch
			{
				rVal = "";
			}
			return rVal;
		}

		private void ChkEOF()
		{
			if (actRow == null)
			{
				EOF = true;
				return;
			}
			EOF = false;

		}

	}

}
