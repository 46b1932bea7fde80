' Reads highlighting definitions from a database file and writes one highlighting file per schema.
' Import first fills a dictionary of schemas keyed by the ftSveName ids, then walks ftTerms,
' creating any schema whose id is not yet known and grouping styled terms into synonym groups per
' schema. After the connection is closed, each schema is exported to a file named after it with
' the .INAVHL extension.
Imports BELTETO.TextHighlighting
Imports DataBase.Common

Public Class CSearchImporter

    Protected m_fileName As String
    Protected m_schemaDict As Dictionary(Of Integer, BELTETO.TextHighlighting.Schema)

    Public Sub New(ByVal fileName As String)
        m_fileName = fileName
    End Sub

    Public Sub Import()
        ' Recreated on each call so a repeated import starts empty; a duplicate id in ftSveName
        ' would make Add throw.
        m_schemaDict = New Dictionary(Of Integer, BELTETO.TextHighlighting.Schema)

        Dim dbCn As New DbConnect()
        dbCn.Connect(m_fileName, True, False)

        Dim rs As SipRecordset = dbCn.GetRs("SELECT id, Name FROM ftSveName", False, 0, False, 0, False, False)
        While Not rs.EOF
            Dim id As Integer = CInt(rs.ValNum("id"))
            Dim name As String = rs.ValStr("Name")
            Dim schema As New Schema()
            schema.Name = name
            m_schemaDict.Add(id, schema)
            rs.MoveNext()
        End While
        rs.Close(False)

        Dim sql As String = "SELECT * FROM ftTerms"
        Dim rsFtTerms As SipRecordset = dbCn.GetRs(sql, False, 0, False, 0, False, False)

        While Not rsFtTerms.EOF
            Dim schemaNumber As Integer = CInt(rsFtTerms.ValNum("id"))
            If Not m_schemaDict.ContainsKey(schemaNumber) Then
                Dim newSchema As New Schema()
                If schemaNumber = 99 Then
                    newSchema.Name = "DefaultSchema"
                Else
                    newSchema.Name = "Schema" & schemaNumber.ToString()
                End If
                m_schemaDict.Add(schemaNumber, newSchema)
            End If

            Dim bold As Boolean = rsFtTerms.ValBool("Bold")
            Dim FC As Long = rsFtTerms.ValNum("FC")
            Dim BC As Long = rsFtTerms.ValNum("BC")
            Dim term As String = rsFtTerms.ValStr("term")
            ' The cursor is advanced here, before the Continue While below, so skipped rows still
            ' move the loop forward.
            rsFtTerms.MoveNext()

            ' Terms with no colours and no bold are skipped, but their schema has already been
            ' created above and is still exported.
            If FC = 0 And BC = 0 And Not bold Then
                Continue While
            End If

            Dim currentSchema As Schema = m_schemaDict(schemaNumber)
            Dim synonymGroup As SynonymGroup = Nothing
            ' With no Exit For, the last group with the same bold, foreground and background wins;
            ' a new group is named after the current term.
            For Each SG As SynonymGroup In currentSchema.GetAllSynonymGroups()
                If SG.Style.Bold = bold AndAlso SG.Style.ForeColor.ColorNumber = FC AndAlso SG.Style.BackColor.ColorNumber = BC Then
                    synonymGroup = SG
                End If
            Next
            If synonymGroup Is Nothing Then
                synonymGroup = New SynonymGroup(currentSchema, term)
                synonymGroup.Style.Bold = bold
                synonymGroup.Style.ForeColor.ColorNumber = FC
                synonymGroup.Style.BackColor.ColorNumber = BC
            End If

            Dim synonym As Synonym = New Synonym(synonymGroup, term, False)
            synonym.Priority = 10
        End While
        rsFtTerms.Close(False)

        dbCn.CloseCn()

        'Steg 2. spare resultat
        For Each schemaEntry As KeyValuePair(Of Integer, BELTETO.TextHighlighting.Schema) In m_schemaDict
            Dim Schema As BELTETO.TextHighlighting.Schema = schemaEntry.Value
            Dim fileName As String = Schema.Name & ".INAVHL"
            Dim inavhl As New INAVHL(fileName)
            inavhl.Export(Schema)
        Next
    End Sub

End Class
