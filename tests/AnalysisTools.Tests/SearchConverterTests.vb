Imports IxsaLix.Data.Database
Imports IxsaLix.Types

''' <summary>
''' The search converter (003): a search saved in the old cSearch database becomes an IxsaLix
''' Search.Object whose fields carry the condition XML the server reads.
''' </summary>
Public Class SearchConverterTests

    ''' <summary>
    ''' Built once, when the class is first used, and shared by all tests here; they only read it.
    ''' </summary>
    Private Shared ReadOnly SearchDb As String = CreateSearchDb()

    ''' <summary>
    ''' Search 1 "Motors": applicant organisation (boolean text), local comment (easy text), and a
    ''' nested search 2 "Sub". Search 3 "Empty": an empty comment and a nested search that names
    ''' no stored search.
    ''' </summary>
    Private Shared Function CreateSearchDb() As String
        Dim dbPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "analysistools_csearch.db")
        If IO.File.Exists(dbPath) Then IO.File.Delete(dbPath)
        Dim cn As New Connector
        cn.CreateDb(dbPath)
        ' SrchType gives each search its fields by seq: search 1 has types 4, 8 and 14 (applicant,
        ' comment, nested search), search 2 has only 8, and search 3 has 8 and 14. The SrchFld12
        ' row 4 has no SrchIdx row and is used only by the legal status test.
        For Each sql As String In {
            "create table SrchIdx (idx integer, name text, typ integer, crTme datetime, appendResId integer, saveResId integer, dateBehind integer)",
            "create table SrchType (idx integer, seq integer, type integer)",
            "create table SrchFld4 (idx integer, OptAnd integer, OptOr integer, OptNot integer, org integer, OptOAss integer, OptTAss integer, txt text)",
            "create table SrchFld4_1 (idx integer, assIdx integer, asstxt text)",
            "create table SrchFld8 (idx integer, OptAnd integer, OptOr integer, OptNot integer, OptLcl integer, txt text)",
            "create table SrchFld14 (idx integer, seq integer, OptAnd integer, OptOr integer, OptNot integer, SrchIdx integer, Srch text)",
            "create table SrchFld12 (idx integer, OptAnd integer, OptOr integer, OptNot integer, ChkNotSpec integer, ChkPub integer, ChkGrant integer, ChkDead integer, ChkUtil integer)",
            "insert into SrchIdx values (1, 'Motors', 0, '2020-03-15 10:00:00', 0, 0, 0)",
            "insert into SrchIdx values (2, 'Sub', 0, '2020-03-15 10:00:00', 0, 0, 0)",
            "insert into SrchIdx values (3, 'Empty', 1, '2020-03-15 10:00:00', 0, 0, 0)",
            "insert into SrchType values (1, 1, 4), (1, 2, 8), (1, 3, 14), (2, 1, 8), (3, 1, 8), (3, 2, 14)",
            "insert into SrchFld4 values (1, 1, 0, 0, 1, 0, 0, 'Siemens AG or (Bosch and not ""Bosch Rexroth"")')",
            "insert into SrchFld8 values (1, 0, 1, 0, 1, 'check later'), (2, 1, 0, 0, 0, 'x'), (3, 1, 0, 0, 1, '')",
            "insert into SrchFld14 values (1, 3, 0, 0, 1, 2, 'Sub'), (3, 2, 1, 0, 0, 99, 'gone')",
            "insert into SrchFld12 values (4, 0, 1, 0, 0, 1, 0, 1, 0)"}
            ' Passing the statement as the message names the failing SQL if the setup breaks.
            Assert.True(cn.Execute(sql), sql)
        Next
        cn.Close()
        Return dbPath
    End Function

    <Fact>
    Public Sub SavedSearchBecomesServerConditionXml()
        Dim itf As New cSearchConverter.Itf()
        itf.Init(SearchDb)

        Dim srch As Search.Object = itf.ConvertSearch(1)

        Assert.Equal("Motors", srch.name)
        ' typ 0 in SrchIdx gives local; search 3, with typ 1, gives glob further down.
        Assert.Equal(Search.Location.local, srch.type)
        Dim fields() As Search.Field = srch.fields.GetSortedList
        ' The operators come from the option flags: SrchFld4 has OptAnd set, the SrchFld8 row of
        ' search 1 has OptOr set, and the SrchFld14 row has OptNot set.
        Assert.Equal({"and", "or", "not"}, fields.Select(Function(f) f.op).ToArray)
        ' The boolean text is parsed into nested elements, and idx counts every element from 1 to
        ' 11 in document order. The parentheses become an inner brk with an empty val, the quoted
        ' phrase becomes a single value without its quotes, and "and not" becomes two op elements.
        ' The outer pos 1 is the field's position.
        Assert.Equal("<brk val=""ass"" idx=""1"" pos=""1"" cmp=""0"" type=""3"">" &
                     "<col val=""ass"" idx=""2"" pos=""0"" cmp=""0""><val val=""Siemens AG"" idx=""3"" pos=""0"" cmp=""0"" /></col>" &
                     "<op val=""or"" idx=""4"" pos=""0"" cmp=""0"" />" &
                     "<brk val="""" idx=""5"" pos=""0"" cmp=""0"">" &
                     "<col val=""ass"" idx=""6"" pos=""0"" cmp=""0""><val val=""Bosch"" idx=""7"" pos=""0"" cmp=""0"" /></col>" &
                     "<op val=""and"" idx=""8"" pos=""0"" cmp=""0"" /><op val=""not"" idx=""9"" pos=""0"" cmp=""0"" />" &
                     "<col val=""ass"" idx=""10"" pos=""0"" cmp=""0""><val val=""Bosch Rexroth"" idx=""11"" pos=""0"" cmp=""0"" /></col>" &
                     "</brk></brk>", fields(0).xmlCond)
        ' OptLcl 1 makes the column "cmt"; search 2 has OptLcl 0, and its comment column is
        ' expected as "netCmt" below.
        Assert.Equal("<brk val=""cmt"" idx=""1"" pos=""2"" cmp=""0"">" &
                     "<col val=""cmt"" idx=""2"" pos=""0"" cmp=""7""><val val=""check later"" idx=""3"" pos=""0"" cmp=""7"" /></col>" &
                     "</brk>", fields(1).xmlCond)

        ' the nested search is converted whole as sub-search 1
        Assert.True(fields(2).isSubSearch)
        Assert.Equal(Search.SubSearchValueType.sbSubSearch, fields(2).subSrchValType)
        ' srch.fields is looked up by position starting at 1, whereas the sorted array above
        ' starts at 0; the nested search sits one level down, as the first field of the sub-search
        ' wrapper.
        Dim subSrch As Search.Object = fields(2).subSearchObj.fields(1).subSearchObj
        Assert.Equal("Sub", subSrch.name)
        Assert.Contains("<col val=""netCmt""", subSrch.fields(1).xmlCond)
    End Sub

    <Fact>
    Public Sub EmptyTextUnknownSearchAndMissingInitGiveEmptyResults()
        Dim itf As New cSearchConverter.Itf()
        ' Without Init, ConvertSearch has to throw SipNotInitializedException, not return an empty
        ' search.
        Assert.Throws(Of IxsaLix.Exceptions.SipNotInitializedException)(Function() itf.ConvertSearch(1))
        itf.Init(SearchDb)

        ' an empty comment leaves its bracket empty; a nested search naming nothing has no sub-search
        Dim srch As Search.Object = itf.ConvertSearch(3)
        Assert.Equal(Search.Location.glob, srch.type)
        ' An empty comment text gives a self-closing bracket with no column in it.
        Assert.Equal("<brk val=""cmt"" idx=""1"" pos=""1"" cmp=""0"" />", srch.fields(1).xmlCond)
        ' SrchIdx 99 has no row, so the wrapper exists but holds no fields.
        Assert.Equal(0, srch.fields(2).subSearchObj.fields.Count)

        ' an id that is not stored gives an empty search
        Dim unknown As Search.Object = itf.ConvertSearch(42)
        ' An unknown id gives no exception, only an empty search with id 0.
        Assert.Equal(0, unknown.id)
        Assert.Equal(0, unknown.fields.Count)
    End Sub

    <Fact>
    Public Sub LegalStatusFlagsCloseTheirColumnAndBracket()
        ' published and dead: the states go into one column "rs", after which writing goes on at the field's root again
        Dim prs As New cSearchConverter.Common.Parse
        prs.CreateXmlEty("Cnd")
        ' srchId 4 selects the SrchFld12 row whose OptOr is set, giving the op "or"; ChkPub and
        ' ChkDead are 1, and the other states are 0.
        Dim cm As New cSearchConverter.CMLSEval With {.dbPath = SearchDb, .srchId = 4}
        cm.CreateXML(prs, 1)

        Assert.Equal("or", cm.op)
        ' After the legal status field is written, the current node is back at Cnd, so the next
        ' field would go in beside this bracket and not inside it.
        Assert.Equal("Cnd", prs.xmlSrch.actNde.Name)
        Assert.Equal("<search><Cnd><brk val=""lsEval"" idx=""1"" pos=""1"" cmp=""0"">" &
                     "<col val=""rs"" idx=""2"" pos=""0"" cmp=""0""><val val=""2,8"" idx=""3"" pos=""0"" cmp=""8"" /></col>" &
                     "</brk></Cnd></search>", prs.GetSource)
    End Sub

End Class
