' Imports synonyms typed one per line, either into a single existing or newly named group, or into
' one new group per line. The constructor fills the combo box from the schema's groups, records
' which group each combo index stands for, and preselects the given group. On OK, each non-blank
' line is split on commas and semicolons, and each trimmed part becomes a Synonym whose parent is
' the target group. Choosing a combo entry switches to single-group mode, and that radio button
' enables or disables the combo box.
Imports BELTETO.UO
Imports IxsaLix.Diagnostics

Public Class SynonymImportDialog

    Protected m_schema As Schema
    ''' <summary>
    ''' Keys are the combo indexes returned by Items.Add. A name typed into the combo box that is
    ''' not in the list has SelectedIndex -1 and so has no key.
    ''' </summary>
    Protected m_synGrpDict As Dictionary(Of Integer, SynonymGroup)

    Public Sub New(ByVal schema As Schema, ByVal selectedSynGrp As SynonymGroup)
        If (schema Is Nothing) Then
            m_schema = Schema.Default
        Else
            m_schema = schema
        End If

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu.
        translate()

        AddSynonymGroups(selectedSynGrp)

        ' Without a preselected group the dialog starts in per-line mode. The combo box stays
        ' disabled until rbOneGroup_CheckedChanged enables it.
        If (selectedSynGrp Is Nothing) Then
            rbMultiGroup.Checked = True
            cbSynGroups.Enabled = False
        Else
            rbOneGroup.Checked = True
        End If
    End Sub

    Protected Sub AddSynonymGroups(ByVal selectedSynGrp As SynonymGroup)
        m_synGrpDict = New Dictionary(Of Integer, SynonymGroup)()
        cbSynGroups.Items.Clear()
        Dim idx As Integer

        For Each synGrp As SynonymGroup In m_schema.GetAllItems()
            idx = cbSynGroups.Items.Add(synGrp.Name)
            m_synGrpDict.Add(idx, synGrp)

            If selectedSynGrp IsNot Nothing AndAlso synGrp.Equals(selectedSynGrp) Then
                cbSynGroups.SelectedIndex = idx
            End If
        Next
    End Sub

    Private Sub translate()
        cmdOk.Text = LngSelect.LocalisationDb.GetLng(122) ' "OK"
        cmdCancel.Text = LngSelect.LocalisationDb.GetLng(24) ' "Cancel"

        ' ########### LOCALISATION ########### 
        Me.Text = LngSelect.LocalisationDb.GetLng(2501)
        ' "Synonym Import"
        ' ########### LOCALISATION ########### 
    End Sub

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        Dim groupPerLine As Boolean

        Dim synGroup As SynonymGroup = Nothing

        ' groupPerLine is True when rbMultiGroup is checked, and then a new group is made for each
        ' line.
        If (rbOneGroup.Checked) Then
            ' A typed name not in the list misses here, so a new group is created and named after
            ' the combo box text.
            If (m_synGrpDict.ContainsKey(cbSynGroups.SelectedIndex)) Then
                synGroup = m_synGrpDict(cbSynGroups.SelectedIndex)
            Else
                synGroup = New SynonymGroup(m_schema, cbSynGroups.Text, CType(Nothing, List(Of Synonym)))
            End If

            groupPerLine = False
        Else
            groupPerLine = True
        End If

        If (synGroup Is Nothing And Not groupPerLine) Then
            MsgBox("Unknown Import Error", MsgBoxStyle.Exclamation, "")
            Return
        End If

        Dim syn As Synonym
        Dim synLine As String
        Dim synTrimmedLine As String
        Dim parts() As String
        Dim part As String
        Dim firstPart As String

        ' Synonyme hinzufügen
        For Each synLine In txtSynList.Lines
            synTrimmedLine = synLine.Trim()
            If (String.IsNullOrEmpty(synTrimmedLine)) Then
                Continue For
            End If
            firstPart = ""
            If (groupPerLine) Then
                ' In per-line mode each line gets a fresh group with an empty name, which is
                ' renamed after its parts are read.
                synGroup = New SynonymGroup(m_schema, "", CType(Nothing, List(Of Synonym)))
            End If

            ' The untrimmed line is split, and each part is trimmed below. For example, "car,
            ' auto; vehicle" gives the parts "car", "auto" and "vehicle", and so three synonyms.
            parts = synLine.Split(",;".ToCharArray())
            For Each part In parts
                part = part.Trim()
                If (Not String.IsNullOrEmpty(synTrimmedLine) AndAlso Not String.IsNullOrEmpty(part)) Then
                    ' The new Synonym is not collected here. The group is only passed to it as its
                    ' parent, and synonyms are created as non-regex.
                    syn = New Synonym(synGroup, part, False)
                    firstPart = part
                End If
            Next

            If (groupPerLine) Then
                ' firstPart is overwritten for each non-empty part, so the group takes the last
                ' part's name. For example, "car, auto" gives "auto", and a line such as ",;"
                ' leaves the name empty.
                synGroup.Name = firstPart
            End If
        Next

        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cbSynGroups_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbSynGroups.SelectedIndexChanged
        ' Picking any group implies single-group mode.
        rbOneGroup.Checked = True
    End Sub


    Private Sub rbOneGroup_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbOneGroup.CheckedChanged
        cbSynGroups.Enabled = rbOneGroup.Checked
    End Sub

    Private Sub SynonymImportDialog_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
