Imports SipServerComm
Imports IxsaLix.Types

Namespace Global.SIPFamilyChart

    ''' <summary>
    ''' The family chart of a patent member (the chart component is absent; written from its callers):
    ''' a window with the members of the member's family, as the server's network info gives them. A
    ''' double click on a member shows it in the patent view (patChange); Refresh asks the view to draw
    ''' the chart again (refresh).
    ''' </summary>
    Public Class Itf

        Public Event patChange(ByVal docId As String)
        Public Event refresh()

        Private meForm As Form = Nothing
        Private WithEvents meList As ListView = Nothing
        Private WithEvents meRefresh As Button = Nothing

        ''' <summary>
        ''' Nothing while no chart is shown, else the member id of the chart.
        ''' </summary>
        Public Function GetStatus() As Object
            If meForm Is Nothing OrElse meForm.IsDisposed Then Return Nothing
            Return meForm.Tag
        End Function

        Public Sub ShowFamilyChart(ByVal memId As Long, ByVal usr As User)
            If GetStatus() Is Nothing Then CreateForm()
            meForm.Tag = memId
            meList.Items.Clear()
            Dim fam() As SipPatentMember = New SipZenvaTec().GetZenvaTec(usr, New Long() {memId})
            If fam IsNot Nothing Then
                For Each p As SipPatentMember In fam
                    If p IsNot Nothing Then meList.Items.Add(p.DocId.ToString, p.FullName, -1)
                Next
            End If
            meForm.Show()
            meForm.BringToFront()
        End Sub

        ''' <summary>
        ''' The patent view has left the chart's document: the members can't be picked until refresh.
        ''' </summary>
        Public Sub DisableAll()
            meList.Enabled = False
        End Sub

        Public Sub enableAll()
            meList.Enabled = True
        End Sub

        Private Sub CreateForm()
            meForm = New Form
            meForm.Text = LngSelect.LocalisationDb.GetLng(1952)
            meForm.Size = New Size(320, 360)
            meList = New ListView
            meList.View = View.List
            meList.Dock = DockStyle.Fill
            meList.MultiSelect = False
            meRefresh = New Button
            meRefresh.Text = "Refresh"
            meRefresh.Dock = DockStyle.Bottom
            meForm.Controls.Add(meList)
            meForm.Controls.Add(meRefresh)
        End Sub

        Private Sub meList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles meList.DoubleClick
            If meList.SelectedItems.Count > 0 Then RaiseEvent patChange(meList.SelectedItems(0).Name)
        End Sub

        Private Sub meRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles meRefresh.Click
            RaiseEvent refresh()
        End Sub

    End Class

End Namespace
