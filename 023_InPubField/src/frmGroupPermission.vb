''' <summary>
''' Picks the group that may write an additional field. After the form hides, the caller reads
''' IsOk and SelectedId.
''' </summary>
Public Class frmGroupPermission

    Public IsOk As Boolean = False

    Public Sub New(ByVal inGroups As Hashtable, ByVal fieldName As String)

        ' This call is required by the designer.
        InitializeComponent()

        Text = Text & " - " & fieldName
        lstGroups.DisplayMember = "Name"
        For Each g As GroupType In inGroups.Values
            lstGroups.Items.Add(g)
            If g.IsSelected Then lstGroups.SelectedItem = g
        Next
    End Sub

    Public Sub SetButtonsEnabled(ByVal inVal As Boolean)
        btnOk.Enabled = inVal
    End Sub

    ''' <summary>
    ''' Id of the chosen group, 0 when none is chosen.
    ''' </summary>
    Public ReadOnly Property SelectedId() As Long
        Get
            If lstGroups.SelectedItem Is Nothing Then Return 0
            Return CType(lstGroups.SelectedItem, GroupType).Id
        End Get
    End Property

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        IsOk = True
        Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Hide()
    End Sub

End Class
