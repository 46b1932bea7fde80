/*
 * Builds an XML document through Itf's cursor-style writer, then parses it back with a second Itf
 * and walks it with the move and read calls. It also checks the fallbacks: false from SetSource
 * for malformed text, empty text for a missing node, and a null current node after moving to a
 * missing child.
 */
using Xunit;

namespace SipXMLParser.Tests
{
    public class ItfTests
    {
        [Fact]
        public void BuildsADocumentAndReadsItBack()
        {
            var w = new Itf();
            // AddNodeMove steps into the new node, so doc becomes RN's child; AddNode leaves the
            // cursor on doc, so title and kd end up as siblings under it.
            w.AddNodeMove("RN");
            w.AddNodeMove("doc");
            w.AddAttribute("id");
            w.SetAttributeVal("id", "7");
            w.AddNode("title");
            w.AddNode("kd");
            // "Title" finds the node added as "title", so node names match without regard to case
            // here (as "KD" does below).
            w.SetNodeVal("Title", "Fuel cell");
            w.SetNodeVal("kd", "A1");
            // Moving back to RN makes the second, empty doc a sibling of the first and not a child
            // of it.
            w.MoveParent();
            w.AddNode("doc");
            string xml = w.GetSource();
            Assert.Equal("<RN><doc id=\"7\"><title>Fuel cell</title><kd>A1</kd></doc><doc /></RN>", xml);

            var r = new Itf();
            Assert.True(r.SetSource(ref xml));
            r.MoveRootNode();
            r.MoveChildNode("doc");
            Assert.Equal("7", r.GetAttributeVal("id"));
            Assert.Equal("Fuel cell", r.GetNodeVal("title"));
            Assert.Equal(2, r.GetNodeCount());
            // The first doc is not the last, because the empty doc follows it.
            Assert.False(r.ActNodeIsLast());
            Assert.Equal("A1", r.GetNodeVal("KD"));
            r.MoveFirst();
            r.MoveNext();
            Assert.True(r.ActNodeIsLast());
            r.MoveParent();
            r.MoveParent();
            r.MoveLast();
            Assert.True(r.ActNodeIsLast());
            // An empty string is how GetAttributeVal reports an id that the node it reaches does
            // not carry.
            Assert.Equal("", r.GetAttributeVal("id"));
        }

        [Fact]
        public void MalformedXmlOrMissingNodes_GiveFalseEmptyOrNull()
        {
            var p = new Itf();
            string bad = "<RN><doc></RN>";
            Assert.False(p.SetSource(ref bad));
            // After a failed parse, GetSource gives an empty string.
            Assert.Equal("", p.GetSource());

            string good = "<RN><doc/></RN>";
            Assert.True(p.SetSource(ref good));
            p.MoveRootNode();
            Assert.Equal("", p.GetNodeVal("missing"));
            p.MoveChildNode("missing");
            // A missing child leaves the cursor on no node, not on the parent.
            Assert.True(p.ActNodeIsNull());
        }
    }
}
