/*
 * Wraps an XmlDocument behind one movable cursor (actNode) so that COM clients can load, build and
 * walk XML through simple calls. A caller either loads text with SetSource or builds a tree with
 * AddNode and AddNodeMove, then positions the cursor with the Move methods and reads or writes
 * values relative to it. Because SetSource clears the cursor, MoveRootNode must come before any
 * read. A typical loop is MoveFirst, then repeated MoveNext until ActNodeIsNull reports true.
 */
using System;
using System.Linq;
using System.Xml;
using System.Runtime.InteropServices;

namespace SipXMLParser
{
    /// <summary>
    /// AutoDual exposes every public method below to COM callers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual),
    ComVisible(true)]

    public class Itf
    {
        /// <summary>
        /// Holds the whole tree. Destroy sets it to null, and SetSource creates a new one.
        /// </summary>
        XmlDocument xDoc = new XmlDocument();
        /// <summary>
        /// The cursor. When it is null, new nodes are added to the document itself and the value
        /// getters return an empty string.
        /// </summary>
        XmlNode actNode;
        

		~Itf()
        {
            Destroy();
        }
	
        /// <summary>
        /// COM activation needs a public parameterless constructor.
        /// </summary>
        public Itf()
        {            
        }
        
        /// <summary>
        /// After this runs, calls that use xDoc fail until SetSource creates a new document.
        /// </summary>
        public void Destroy()
        {
            if (xDoc != null)
            {                
                xDoc = null;
                System.GC.Collect();
            }
        }
        
        public String GetSource()
        {
            return xDoc.InnerXml;
        }
        
        public bool SetSource(ref String inXML)
        {
            // The previous document and every node in it are dropped, and the cursor is cleared
            // with it.
            xDoc = new XmlDocument();
            actNode = null;
            System.GC.Collect();
            return LoadXml(ref inXML);
        }

        public void AddNode(String inNodeName)
        {
            AddChildNode(inNodeName, false);
        }

        public void AddNodeMove(String inNodeName)
        {
            AddChildNode(inNodeName, true);
        }

        /// <summary>
        /// When the cursor is null the node becomes a child of the document. XmlDocument accepts
        /// only one root element, so a second such call fails.
        /// </summary>
        private void AddChildNode(String inNodeName, bool doMove)
        {
            XmlNode newNode = GetNewNode(inNodeName);

            if (actNode == null)
            {
                xDoc.AppendChild(newNode);
            }
            else
            {
                actNode.AppendChild(newNode);
            }

            if (doMove)
            {
                actNode = newNode;
            }
        }

        public void AddAttribute(String inAttrName)
        {
            if (actNode != null)
            {
                actNode.Attributes.Append(GetNewAttribute(inAttrName));
            }
        }

        public void SetNodeVal(String inNodeName, String inVal)
        {
            if (actNode != null)
            {
                XmlNode node = GetChildNodeByName(actNode, inNodeName);
                if (node != null)
                {
                    node.InnerText = inVal;
                }
            }
        }

        /// <summary>
        /// The attribute must already exist, for example from AddAttribute, because the indexer
        /// returns null for a missing name.
        /// </summary>
        public void SetAttributeVal(String inAttrName, String inVal)
        {
            if (actNode != null)
            {
                actNode.Attributes[inAttrName].Value = inVal;
            }
        }

        /// <summary>
        /// An empty string comes back for a null cursor, a missing child, an error, or a child
        /// whose text is empty. The return value alone cannot tell these cases apart.
        /// </summary>
        public String GetNodeVal(String inNodeName)
        {
            try
            {
                if (actNode != null)
                {
                    XmlNode node = GetChildNodeByName(actNode, inNodeName);
                    if (node != null)
                    {
                        return node.InnerText;
                    }
                    return "";
                }
                return "";
            }
            catch (Exception ex)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
                return "";
            }
        }

        public String GetAttributeVal(String inAttrName)
        {
            try
            {
                if (actNode != null)
                {
                    XmlAttribute attr = actNode.Attributes[inAttrName];
                    if (attr != null)
                    {
                        return attr.Value;
                    }
                    return "";
                }
                return "";
            }
            catch (Exception ex)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
                return "";
            }
        }

        public void MoveRootNode()
        {
            // DocumentElement skips any XML declaration or comment that precedes the root element.
            actNode = xDoc.DocumentElement;
        }

        public void MoveChildNode(String inNodeName)
        {
            actNode = GetChildNodeByName(actNode, inNodeName);
        }

        /// <summary>
        /// From the root element this moves to the document node, and one more call sets the cursor
        /// to null.
        /// </summary>
        public void MoveParent()
        {
            if (actNode != null)
            {
                actNode = actNode.ParentNode;
            }
        }

        /// <summary>
        /// If there are no children, the cursor stays where it is. MoveFirst sets it to null in
        /// that case instead.
        /// </summary>
        public void MoveFirstChild()
        {
            if ((actNode != null) && (actNode.ChildNodes.Count > 0))
            {
                actNode = actNode.FirstChild;
            }
        }

        public void MoveFirst()
        {
            if (actNode != null)
            {
                if (actNode.ChildNodes.Count > 0)
                {
                    actNode = actNode.ChildNodes[0];
                } 
                else
                {
                    actNode = null;
                }
            }
        }

        public void MoveLast()
        {
            if (actNode != null)
            {
                actNode = actNode.ChildNodes[actNode.ChildNodes.Count - 1];
            }
        }

        /// <summary>
        /// Past the last sibling the cursor becomes null, which ends a MoveFirst/MoveNext loop.
        /// </summary>
        public void MoveNext()
        {
            if (actNode != null)
            {
                actNode = actNode.NextSibling;
            }
        }

        public void MovePrev()
        {
            if (actNode != null)
            {
                actNode = actNode.PreviousSibling;
            }
        }

        /// <summary>
        /// This counts the cursor together with all its siblings, text and comment nodes included.
        /// </summary>
        public Int64 GetNodeCount()
        {
            return actNode.ParentNode.ChildNodes.Count;
        }

        public bool ActNodeIsLast()
        {
            if (actNode.NextSibling == null)
            {
                return true;
            }
            return false;
        }

        public bool ActNodeIsNull()
        {
            if (actNode == null)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Parse errors are swallowed and reported only as false. A null resolver keeps external
        /// DTDs and entities from being fetched.
        /// </summary>
        private bool LoadXml(ref String inXML)
        {
            bool retVal = false;

            try
            {
                xDoc.XmlResolver = null;
                xDoc.LoadXml(inXML);
                retVal = true;
            }
            catch (Exception)
            {
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// The match ignores case and surrounding spaces, and the first match wins. For example,
        /// "ITEM " finds &lt;item&gt;.
        /// </summary>
        private XmlNode GetChildNodeByName(XmlNode inNode, String inChildNodeName)
        {
            XmlNode retVal = null;

            foreach (XmlNode node in inNode.ChildNodes)
            {
                if (node.Name.Trim().ToLower().Equals(inChildNodeName.Trim().ToLower()))
                {
                    retVal = node;
                    break;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Both factories use an empty namespace URI, so created nodes carry no namespace.
        /// </summary>
        private XmlAttribute GetNewAttribute(String inAttrName)
        {
            return (XmlAttribute)xDoc.CreateNode(XmlNodeType.Attribute, inAttrName, "");
        }

        private XmlNode GetNewNode(String inNodeName)
        {
            return xDoc.CreateNode(XmlNodeType.Element, inNodeName, "");                       
        }
    }
}
