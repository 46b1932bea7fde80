' Dialog for editing a stopword and its language code. AddItems fills the combo box with language
' names and maps each item index to its code in m_lngDict. Lng converts between code and selection
' in both directions, falling back to free text for codes not in the map.
Imports LngSelect
Imports LngSelect.LocalisedControls

Public Class EditStopwordDialog
    Protected m_lngDict As Dictionary(Of Integer, String)


    Public Sub New()
        InitializeComponent()
        AddItems()
    End Sub

#Region "Props"
    Property Word() As String
        Get
            Return txtWord.Text
        End Get
        Set(value As String)
            txtWord.Text = value
        End Set
    End Property

    Property Lng() As String
        Get
            Return GetLng()
        End Get
        Set(value As String)
            ' Selects the item whose stored code matches; an unknown code is written into the
            ' combo box text instead.
            For Each kv As KeyValuePair(Of Integer, String) In m_lngDict
                If kv.Value = value Then
                    cbLng.SelectedIndex = kv.Key
                    Return
                End If
            Next

            cbLng.Text = value
        End Set
    End Property
#End Region

#Region "ComboBox"
    Public Sub AddItems()
        cbLng.Items.Clear()

        m_lngDict = New Dictionary(Of Integer, String)()
        AddItem("de")
        AddItem("en")
        AddItem("es")
        AddItem("fr")
        ' The empty code gets its own item, whose shown name comes from WordList.GetLngName.
        AddItem("")
    End Sub

    Public Sub AddItem(lng As String)
        Dim idx As Integer = (cbLng.Items.Add(WordList.GetLngName(lng)))
        m_lngDict.Add(idx, lng)
    End Sub

    Public Function GetLng() As String
        ' SelectedIndex is -1 when nothing is selected, so typed text that matches no item is
        ' returned as is.
        If m_lngDict.ContainsKey(cbLng.SelectedIndex) Then
            Return m_lngDict(cbLng.SelectedIndex)
        End If

        Return cbLng.Text
    End Function
#End Region

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
