Imports System.Reflection

''' <summary>
''' Driving the windows as a user would: pumping the test thread's messages while the tree loads on
''' its own threads, and answering the dialogs that the code under test shows modally.
''' </summary>
Module Ui

    ''' <summary>
    ''' Pumps the window messages of the test thread until cond holds, at most ms milliseconds.
    ''' </summary>
    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 15000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If cond() Then Return True
            Threading.Thread.Sleep(20)
        Loop While sw.ElapsedMilliseconds < ms
        Return cond()
    End Function

    ''' <summary>
    ''' Runs act on the next visible window of type T (a dialog the code under test is about to show
    ''' modally) on that window's thread, as a user would answer it.
    ''' </summary>
    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        Answer(Of T)(Function(f) True, act)
    End Sub

    ''' <summary>
    ''' As Answer, once ready holds for the window (the window has loaded what the user reads).
    ''' </summary>
    Public Sub Answer(Of T As Form)(ByVal ready As Func(Of T, Boolean), ByVal act As Action(Of T))
        Dim th As New Threading.Thread(
            Sub()
                Dim sw As Stopwatch = Stopwatch.StartNew()
                While sw.ElapsedMilliseconds < 15000
                    Try
                        For Each f As T In Application.OpenForms.OfType(Of T)().ToArray()
                            If f.IsHandleCreated AndAlso f.Visible AndAlso CBool(f.Invoke(ready, f)) Then
                                Threading.Thread.Sleep(200)
                                f.BeginInvoke(act, f)
                                Return
                            End If
                        Next
                    Catch ex As InvalidOperationException
                    End Try
                    Threading.Thread.Sleep(50)
                End While
            End Sub)
        th.IsBackground = True
        th.Start()
    End Sub

    ''' <summary>
    ''' A left click on a control, raising its Click event with the mouse's data as a real click
    ''' does (the buttons of the dialogs are panels).
    ''' </summary>
    Public Sub Click(ByVal ctrl As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    ''' <summary>
    ''' A press and release of the mouse button on the text of a tree node.
    ''' </summary>
    Public Sub ClickNode(ByVal tree As TreeView, ByVal node As TreeNode, ByVal button As MouseButtons)
        Dim e As New MouseEventArgs(button, 1, node.Bounds.X + 10, node.Bounds.Y + node.Bounds.Height \ 2, 0)
        For Each name As String In New String() {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {e})
        Next
    End Sub

    ''' <summary>
    ''' The first control of type T in the window, at any depth.
    ''' </summary>
    Public Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then Return CType(c, T)
            Dim inner As T = Find(Of T)(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' All tree nodes, depth first.
    ''' </summary>
    Public Function AllNodes(ByVal nodes As TreeNodeCollection) As List(Of TreeNode)
        Dim res As New List(Of TreeNode)
        For Each n As TreeNode In nodes
            res.Add(n)
            res.AddRange(AllNodes(n.Nodes))
        Next
        Return res
    End Function

End Module
