Imports SipServerComm
Imports IxsaLix.Types

Namespace Global.SIPCitationTree

    ''' <summary>
    ''' The citation tree of a patent member (the tree component is absent; written from its callers):
    ''' a window with the member and, under it, the documents that the server's network info gives for
    ''' it (no other request for related documents exists in this program). Each document shows its
    ''' read status (0, 8 read, 24 read and not relevant); a double click shows it in the patent view
    ''' (patChange).
    ''' </summary>
    Public Class Itf

        Public Event patChange(ByVal docid As String, ByVal memid As Integer, ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal status As Integer)

        Private meForm As Form = Nothing
        Private WithEvents meTree As TreeView = Nothing
        Private meStatus As New Dictionary(Of Integer, Integer)

        ''' <summary>
        ''' Nothing while no tree is shown, else the member id of the tree.
        ''' </summary>
        Public Function getStatus() As Object
            If meForm Is Nothing OrElse meForm.IsDisposed Then Return Nothing
            Return meForm.Tag
        End Function

        Public Sub setCitationTree(ByVal memId As Long, ByVal usr As User)
            If getStatus() Is Nothing Then CreateForm()
            meForm.Tag = memId
            meTree.Nodes.Clear()
            Dim root As TreeNode = meTree.Nodes.Add(memId.ToString)
            Dim docs() As SipPatentMember = New SipZenvaTec().GetZenvaTec(usr, New Long() {memId})
            If docs IsNot Nothing Then
                For Each p As SipPatentMember In docs
                    If p Is Nothing Then Continue For
                    Dim node As TreeNode
                    If p.MemId = memId Then
                        node = root
                        node.Text = p.FullName
                    Else
                        node = root.Nodes.Add(p.FullName)
                    End If
                    node.Name = p.DocId.ToString
                    node.Tag = p
                    ShowStatus(node)
                Next
            End If
            root.Expand()
            meForm.Show()
            meForm.BringToFront()
        End Sub

        ''' <summary>
        ''' Sets the read status of the document in the tree.
        ''' </summary>
        Public Sub changeStatus(ByVal docId As Integer, ByVal status As Integer)
            meStatus(docId) = status
            For Each node As TreeNode In meTree.Nodes.Find(docId.ToString, True)
                ShowStatus(node)
            Next
        End Sub

        Private Sub ShowStatus(ByVal node As TreeNode)
            Dim status As Integer = 0
            meStatus.TryGetValue(CInt(node.Name), status)
            If status = 0 Then
                node.ForeColor = Color.Black
            ElseIf status = 8 Then
                node.ForeColor = Color.Gray
            Else
                node.ForeColor = Color.LightGray
            End If
        End Sub

        Private Sub CreateForm()
            meForm = New Form
            meForm.Text = LngSelect.LocalisationDb.GetLng(2637)
            meForm.Size = New Size(320, 360)
            meTree = New TreeView
            meTree.Dock = DockStyle.Fill
            meForm.Controls.Add(meTree)
        End Sub

        Private Sub meTree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles meTree.NodeMouseDoubleClick
            Dim p As SipPatentMember = TryCast(e.Node.Tag, SipPatentMember)
            If p Is Nothing Then Return
            Dim status As Integer = 0
            meStatus.TryGetValue(CInt(p.DocId), status)
            RaiseEvent patChange(p.DocId.ToString, CInt(p.MemId), p.CC, p.DocNo, p.KD, status)
        End Sub

    End Class

End Namespace
