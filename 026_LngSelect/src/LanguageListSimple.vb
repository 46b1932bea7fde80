''' <summary>
'''	lightweight alternative to use internal DB directly instead of SIP
''' </summary>
Public Class LanguageListSimple

#Region " Properties "

    ''' <summary>
    ''' Text by ID for one language; it is Nothing until a connection succeeds in Load, and both
    ''' GetLng overloads treat Nothing as not loaded.
    ''' </summary>
    Protected m_lngDict As Dictionary(Of Long, String)

    Protected m_lng As String
    Public ReadOnly Property Lng() As String
        Get
            Return m_lng
        End Get
    End Property

#End Region


    Public Sub Load(ByVal dbPath As String, ByVal lng As String)
        Dim sql As String

        ' Only "de", ignoring case and surrounding spaces, selects the DE column; any other code
        ' falls back to EN, while Lng keeps the code as passed.
        If lng.Trim().ToLower().Equals("de") Then
            sql = "select ID, DE as val from lng"
        Else
            sql = "select ID, EN as val from lng"
        End If

        Dim db As New IxsaLix.Data.Database.Connector

        If (db.Connect(dbPath)) Then

            ' The table and language are replaced only after connecting, so a failed connection
            ' keeps any earlier table.
            m_lngDict = New Dictionary(Of Long, String)
            m_lng = lng

            Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
            Try
                rs = db.GetRecordSet(sql)

                While (rs.ReadNext())
                    Dim key As Long = rs.ValNum("id")
                    Dim text As String = rs.ValStr("val")

                    ' A repeated ID keeps the text of the last row read.
                    If m_lngDict.ContainsKey(key) Then
                        m_lngDict(key) = text
                    Else
                        m_lngDict.Add(key, text)
                    End If

                End While

            Finally
                ' Record set and connection are closed even when reading throws; the exception
                ' still reaches the caller, and the partly filled table stays in place.
                If rs IsNot Nothing Then
                    rs.Close()
                End If
                db.Close()
            End Try

        End If

    End Sub

    Public Function GetLng(ByVal lngid As Long) As String
        Try
            If (m_lngDict Is Nothing) Then
                Throw New InvalidOperationException
            End If
            If (m_lngDict.ContainsKey(lngid)) Then
                Return m_lngDict(lngid)
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reverse lookup by case-insensitive linear scan; it returns the first matching ID in
    ''' dictionary order, or 0 when nothing matches, nothing is loaded or text is Nothing.
    ''' </summary>
    Public Function GetLng(ByVal text As String) As Long
        Try
            If (m_lngDict Is Nothing) Then
                Throw New InvalidOperationException
            End If

            text = text.ToLower()
            For Each l As KeyValuePair(Of Long, String) In m_lngDict
                If (l.Value.ToLower().Equals(text)) Then
                    Return l.Key
                End If
            Next

        Catch ex As Exception
        End Try

        Return 0
    End Function


End Class
