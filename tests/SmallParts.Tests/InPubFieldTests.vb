Imports IxsaLix.Data.Database
Imports IxsaLix.Data.XML

''' <summary>
''' The publication field history (023): Itf.GetPrevVersion asks the user server (process 134) for the
''' history and shows it in frmHistory with the documents of the device database (SQLite).
''' </summary>
Public Class InPubFieldTests

    ''' <summary>
    ''' Builds a fresh SQLite file holding one docRel row for document 501. frmHistory shows its cc,
    ''' docNo and kd together as the document node "EP 1234567 A1".
    ''' </summary>
    Private Shared Function CreateDeviceDb() As String
        Dim dbPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "smallparts_inpubfield.db")
        If IO.File.Exists(dbPath) Then IO.File.Delete(dbPath)
        Dim cn As New Connector
        cn.CreateDb(dbPath)
        cn.Execute("create table docRel (docId integer, cc text, docNo text, kd text)")
        cn.Execute("insert into docRel values (501, 'EP', '1234567', 'A1')")
        cn.Close()
        Return dbPath
    End Function

    ''' <summary>Server answer to the history request: two versions of field 3 on document 501.</summary>
    Private Shared Function HistoryAnswer(ByVal procNo As Integer, ByVal req As String) As String
        ' procNo and req are ignored. Every request gets the same answer: table fieldlist names
        ' field 3, and table fieldvalues has two rows for field 3 on document 501 that differ only
        ' in value and lmodtime.
        Dim x As New Manager
        x.AddTable("fieldlist")
        x.AddField("id")
        x.AddField("name")
        x.AddNew()
        x.ValNum("id") = 3
        x.ValStr("name") = "Priority"
        x.AddTable("fieldvalues")
        x.AddField("id")
        x.AddField("docid")
        x.AddField("value")
        x.AddField("lmodusername")
        x.AddField("lmodtime")
        For Each v As String() In {New String() {"high", "20240102030405"}, New String() {"low", "20240301000000"}}
            x.AddNew()
            x.ValNum("id") = 3
            x.ValNum("docid") = 501
            x.ValStr("value") = v(0)
            x.ValStr("lmodusername") = "anna"
            x.ValStr("lmodtime") = v(1)
        Next
        Return x.Source
    End Function

    <Fact>
    Public Sub HistoryValueIsChosenInFrmHistory()
        ' Register ties HistoryAnswer to process 134 and keeps each request it receives, so the
        ' request can be inspected after the call.
        Dim server As InternServer = InternServer.Register(AddressOf HistoryAnswer, 134)
        Dim itf As New InPubField.Itf
        ' Init must come before GetPrevVersion; the second test shows the exception thrown without
        ' it.
        itf.Init(7)
        itf.DatabasePath = CreateDeviceDb()

        Dim shownNodes As New List(Of String)
        ' GetPrevVersion does not return before frmHistory is closed. The form is therefore driven
        ' from a timer, whose ticks come through while the form's message loop runs.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim frm As Form = Application.OpenForms.OfType(Of InPubField.frmHistory).FirstOrDefault
                               ' Ticks before the form is visible do nothing. Stopping the timer
                               ' first keeps a later tick from acting on the form a second time
                               ' while the click closes it.
                               If frm Is Nothing OrElse Not frm.Visible Then Return
                               t.Stop()
                               Dim tree As TreeView = frm.Controls.Find("treeMain", True)(0)
                               ' The root node is the field name and its first child is the
                               ' document. The version nodes under the document carry each change
                               ' time in their text.
                               Dim docNode As TreeNode = tree.Nodes(0).Nodes(0)
                               shownNodes.Add(tree.Nodes(0).Text)
                               shownNodes.Add(docNode.Text)
                               ' the older version, 2024.01.02
                               tree.SelectedNode = docNode.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Contains("2024.01.02"))
                               ' OK takes the selected version, so the older row's value "high"
                               ' comes back instead of "low".
                               ClickButton(frm.Controls.Find("btnOk", True)(0))
                           End Sub
        t.Start()

        Dim value As String = ""
        ' Returns True and fills value through the ByRef argument once OK is clicked.
        Assert.True(itf.GetPrevVersion(3, 501, value))
        Assert.Equal("high", value)
        Assert.Equal(New String() {"Priority", "EP 1234567 A1"}, shownNodes.ToArray)
        Dim req As New Manager(server.Requests.Single)
        Assert.True(req.SetTable("info"))
        ' The only request sent carries an info table whose action is "6".
        Assert.Equal("6", req.ValStr("action"))
    End Sub

    <Fact>
    Public Sub HistoryNeedsInitAndADatabase()
        Dim value As String = "kept"
        Assert.Throws(Of IxsaLix.Exceptions.SipNotInitializedException)(Function() New InPubField.Itf().GetPrevVersion(value))

        Dim itf As New InPubField.Itf
        itf.Init(7)
        itf.DatabasePath = IO.Path.Combine(IO.Path.GetTempPath(), "smallparts_no_such.db")
        ' A missing database file makes the call throw SipInvalidDataException, and value still
        ' holds "kept", so the ByRef argument is not written on this path.
        Assert.Throws(Of IxsaLix.Exceptions.SipInvalidDataException)(Function() itf.GetPrevVersion(3, 501, value))
        Assert.Equal("kept", value)
    End Sub

    Friend Shared Sub ClickButton(ByVal c As Control)
        ' OnClick is protected, so it is found and invoked through reflection on the control's
        ' runtime type. This raises Click the way a mouse click would.
        c.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

End Class
