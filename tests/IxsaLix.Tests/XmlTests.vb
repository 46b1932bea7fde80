Imports IxsaLix.Data

Public Class XmlTests

    <Fact>
    Public Sub Manager_BuildsTablesThatReadBackFromTheSource()
        ' A table is built by AddTable, then its fields, then AddNew for each row; the Val setters
        ' then fill that row.
        Dim x As New XML.Manager
        x.AddTable("Docs")
        x.AddField("docno")
        x.AddField("pages")
        x.AddField("granted")
        x.AddField("pubdate")
        x.AddNew()
        ' Angle brackets and an ampersand must survive the round trip through Source unchanged.
        x.ValStr("docno") = "EP1000000 <A1> & more"
        x.ValNum("pages") = 12
        x.ValBool("granted") = True
        x.ValDate("pubdate") = New Date(2020, 5, 17, 8, 30, 0)
        ' The second row sets only docno, and its unset pages reads back as 0 below.
        x.AddNew()
        x.ValStr("docno") = "US2000000"
        x.AddTable("User")
        x.AddField("name")
        x.AddNew()
        x.Value("name") = "M&#252;ller"

        ' A second Manager parses the serialised Source, so every value asserted below comes from
        ' the text, not from the writer.
        Dim back As New XML.Manager(x.Source)
        Assert.True(back.IsValid)
        ' The lowercase name still finds the table that was added as "Docs".
        Assert.True(back.SetTable("docs"))
        Assert.Equal(2L, back.Count)
        ' Next is called before the first row is read, and it returns False once both rows are
        ' passed.
        Assert.True(back.Next)
        Assert.Equal("EP1000000 <A1> & more", back.ValStr("docno"))
        Assert.Equal(12L, back.ValNum("pages"))
        Assert.True(back.ValBool("granted"))
        Assert.Equal(New Date(2020, 5, 17, 8, 30, 0), back.ValDate("pubdate"))
        Assert.True(back.Next)
        Assert.Equal("US2000000", back.ValStr("docno"))
        Assert.Equal(0L, back.ValNum("pages"))
        Assert.False(back.Next)
        ' Numeric character references in a field are decoded on reading.
        Assert.Equal("Müller", XML.Manager.GetValueFromTab(x.Source, "User", "name"))
    End Sub

    <Fact>
    Public Sub Manager_ReadsAttributeStyleSources()
        Dim x As New XML.Manager("<SipRoot><Docs><Row docno=""EP1"" pages=""3""/><Row docno=""EP2"" pages=""4""/></Docs></SipRoot>")
        ' The format is recognised from the text itself, where each field is an attribute of a Row
        ' element.
        Assert.Equal(XML.Version.AttributeValue, x.XMLVersion)
        Assert.True(x.SetTable("Docs"))
        Dim docs As New List(Of String)
        While x.Next
            docs.Add(x.ValStr("docno") & ":" & x.ValNum("pages"))
        End While
        Assert.Equal({"EP1:3", "EP2:4"}, docs.ToArray)
    End Sub

    <Fact>
    Public Sub Manager_InvalidSourceAndMissingTable()
        ' The Docs element is never closed, so parsing fails and leaves a message. GetValueFromTab
        ' gives an empty string on such text instead of throwing.
        Dim broken As New XML.Manager("<SipRoot><Docs></SipRoot>")
        Assert.False(broken.IsValid)
        Assert.NotEqual("", broken.LastMessage)
        Assert.Equal("", XML.Manager.GetValueFromTab("<SipRoot><Docs>", "Docs", "docno"))

        ' Docs exists but has no rows, so SetTable succeeds with the cursor already at EOF. Family
        ' is absent, so SetTable returns False.
        Dim x As New XML.Manager("<SipRoot SipVersion=""1""><Docs TabVersion=""1""/></SipRoot>")
        Assert.True(x.IsValid)
        Assert.False(x.SetTable("Family"))
        Assert.True(x.SetTable("Docs"))
        Assert.True(x.EOF)
    End Sub

    <Fact>
    Public Sub EntityConverter_DecodesReferencesAndStripsTags()
        Assert.Equal("a < b é", XML.EntityConverter.Convert("a &lt; b &#233;", True))
        ' The tags are removed but the space between them is kept, which gives two words.
        Assert.Equal("Brake disc", XML.EntityConverter.RemoveXMLTags("<b>Brake</b> <i>disc</i>"))
    End Sub

    <Fact>
    Public Sub GetValueFromTab_DecodesAReferenceAboveTheBasicPlane()
        ' The field's text holds "&#x1F600;", a character that takes two UTF-16 code units.
        Dim src As String = "<SipRoot><Title><Row title=""Brake &amp;#x1F600; disc""/></Title></SipRoot>"
        ' The XML parser turns &amp; into &, and GetValueFromTab then decodes the reference into
        ' both halves of the surrogate pair.
        Assert.Equal("Brake " & Char.ConvertFromUtf32(&H1F600) & " disc", XML.Manager.GetValueFromTab(src, "Title", "title"))
    End Sub

    <Fact>
    Public Sub Manager_AddNewOnALoadedTableWithoutFields()
        ' The table is loaded and no AddField is called, yet AddNew still appends a row (count 1
        ' to 2) and leaves the cursor on it.
        Dim x As New XML.Manager("<SipRoot SipVersion=""1""><Docs TabVersion=""1""><Row><docno>EP1</docno></Row></Docs></SipRoot>")
        Assert.True(x.SetTable("Docs"))
        x.AddNew()
        Assert.Equal(2L, x.Count)
        Assert.False(x.EOF)
    End Sub

    <Fact>
    Public Sub Manager_LoadsANewSourceAfterClear()
        Dim x As New XML.Manager("<SipRoot><Docs><Row docno=""EP1""/></Docs></SipRoot>")
        x.Clear()
        ' Assigning Source after Clear parses the new text. The value is read straight after
        ' SetTable, with no Next.
        x.Source = "<SipRoot><Docs><Row docno=""EP2""/></Docs></SipRoot>"
        Assert.True(x.IsValid)
        Assert.True(x.SetTable("Docs"))
        Assert.Equal("EP2", x.ValStr("docno"))
    End Sub

End Class
