// Stands in for MSXML2, Microsoft XML Core Services 6.0, a COM library that is not to be had here.
// Only the types and members the project calls (008_QuickXml): the SAX reader with its content and
// error handler interfaces, and the DOM document to look at the root element's attributes. The work
// is handed on to System.Xml: the SAX reader walks an XmlReader and raises the handler's events,
// the DOM document is an XmlDocument.
// As in MSXML: whitespace inside the document element comes through characters; after a fatal
// error no further events come and parse/parseURL raise it (COMException) to the caller; load and
// loadXML return False on malformed input and leave the document empty. No document locator is
// handed to the handlers (none of them reads it).
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;

namespace MSXML2
{
    public interface IVBSAXLocator
    {
    }

    public interface IVBSAXAttributes
    {
        int length { get; }
        string getLocalName(int nIndex);
        string getValue(int nIndex);
    }

    public interface IVBSAXContentHandler
    {
        IVBSAXLocator documentLocator { set; }
        void startDocument();
        void endDocument();
        void startPrefixMapping(ref string strPrefix, ref string strURI);
        void endPrefixMapping(ref string strPrefix);
        void startElement(ref string strNamespaceURI, ref string strLocalName, ref string strQName, IVBSAXAttributes oAttributes);
        void endElement(ref string strNamespaceURI, ref string strLocalName, ref string strQName);
        void characters(ref string strChars);
        void ignorableWhitespace(ref string strChars);
        void processingInstruction(ref string strTarget, ref string strData);
        void skippedEntity(ref string strName);
    }

    public interface IVBSAXErrorHandler
    {
        void error(IVBSAXLocator oLocator, ref string strErrorMessage, int nErrorCode);
        void fatalError(IVBSAXLocator oLocator, ref string strErrorMessage, int nErrorCode);
        void ignorableWarning(IVBSAXLocator oLocator, ref string strErrorMessage, int nErrorCode);
    }

    public class SAXXMLReader60
    {
        // E_FAIL, the HRESULT given for a document that is not well-formed.
        private const int ParseErrorCode = unchecked((int)0x80004005);

        public IVBSAXContentHandler contentHandler { get; set; }
        public IVBSAXErrorHandler errorHandler { get; set; }

        // varInput: the XML text.
        public void parse(object varInput)
        {
            using (var reader = XmlReader.Create(new StringReader(Convert.ToString(varInput)), Settings()))
                Walk(reader);
        }

        public void parseURL(string strURL)
        {
            using (var reader = XmlReader.Create(strURL, Settings()))
                Walk(reader);
        }

        private static XmlReaderSettings Settings()
        {
            return new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
        }

        private void Walk(XmlReader reader)
        {
            var handler = contentHandler;
            try
            {
                if (handler != null) handler.startDocument();
                while (reader.Read())
                {
                    if (handler == null) continue;
                    string ns = reader.NamespaceURI, local = reader.LocalName, qName = reader.Name;
                    switch (reader.NodeType)
                    {
                        case XmlNodeType.Element:
                            bool isEmpty = reader.IsEmptyElement;
                            handler.startElement(ref ns, ref local, ref qName, new Attributes(reader));
                            if (isEmpty)
                            {
                                ns = reader.NamespaceURI; local = reader.LocalName; qName = reader.Name;
                                handler.endElement(ref ns, ref local, ref qName);
                            }
                            break;
                        case XmlNodeType.EndElement:
                            handler.endElement(ref ns, ref local, ref qName);
                            break;
                        case XmlNodeType.Text:
                        case XmlNodeType.CDATA:
                        case XmlNodeType.Whitespace:
                        case XmlNodeType.SignificantWhitespace:
                            // Whitespace outside the document element is no content.
                            if (reader.Depth == 0) break;
                            string chars = reader.Value;
                            handler.characters(ref chars);
                            break;
                        case XmlNodeType.ProcessingInstruction:
                            string target = reader.Name, data = reader.Value;
                            handler.processingInstruction(ref target, ref data);
                            break;
                    }
                }
                if (handler != null) handler.endDocument();
            }
            catch (XmlException ex)
            {
                string message = ex.Message;
                if (errorHandler != null) errorHandler.fatalError(null, ref message, ParseErrorCode);
                throw new COMException(message, ParseErrorCode);
            }
        }

        // The attributes of the element the reader stands on, read once (namespace declarations
        // left out, as MSXML does by default).
        private sealed class Attributes : IVBSAXAttributes
        {
            private readonly System.Collections.Generic.List<string[]> items = new System.Collections.Generic.List<string[]>();

            public Attributes(XmlReader reader)
            {
                if (reader.MoveToFirstAttribute())
                {
                    do
                    {
                        if (reader.Prefix != "xmlns" && reader.Name != "xmlns")
                            items.Add(new[] { reader.LocalName, reader.Value });
                    } while (reader.MoveToNextAttribute());
                    reader.MoveToElement();
                }
            }

            public int length { get { return items.Count; } }
            public string getLocalName(int nIndex) { return items[nIndex][0]; }
            public string getValue(int nIndex) { return items[nIndex][1]; }
        }
    }

    public interface IXMLDOMNode
    {
        IXMLDOMNamedNodeMap attributes { get; }
    }

    public interface IXMLDOMNamedNodeMap
    {
        IXMLDOMNode getNamedItem(string name);
    }

    public class DOMDocument60
    {
        private XmlDocument doc = NewDocument();

        // xmlSource: a file path or URL.
        public bool load(object xmlSource)
        {
            return Load(d => d.Load(Convert.ToString(xmlSource)));
        }

        public bool loadXML(string bstrXML)
        {
            return Load(d => d.LoadXml(bstrXML));
        }

        public IXMLDOMNode documentElement
        {
            get { return Node.Of(doc.DocumentElement); }
        }

        private bool Load(Action<XmlDocument> loader)
        {
            var loaded = NewDocument();
            try
            {
                loader(loaded);
            }
            catch (Exception ex) when (ex is XmlException || ex is IOException || ex is UnauthorizedAccessException)
            {
                doc = NewDocument();
                return false;
            }
            doc = loaded;
            return true;
        }

        private static XmlDocument NewDocument()
        {
            return new XmlDocument { XmlResolver = null };
        }

        private sealed class Node : IXMLDOMNode, IXMLDOMNamedNodeMap
        {
            private readonly XmlNode node;

            private Node(XmlNode node) { this.node = node; }

            public static Node Of(XmlNode node) { return node == null ? null : new Node(node); }

            // Elements have attributes; other nodes give Nothing.
            public IXMLDOMNamedNodeMap attributes
            {
                get { return node.Attributes == null ? null : this; }
            }

            public IXMLDOMNode getNamedItem(string name)
            {
                return Of(node.Attributes.GetNamedItem(name));
            }
        }
    }
}
