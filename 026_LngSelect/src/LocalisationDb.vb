''' <summary>
''' Holds the single shared string table for the process. Both GetLng overloads create and load it
''' lazily from the settings' database path and language on first use, while Load does so eagerly
''' with a given path. Whichever runs first wins, because none of them replaces an existing table. A
''' load that throws resets the field to Nothing so a later call retries, but a connection that
''' fails without throwing leaves an empty list in place, which then answers every lookup with an
''' empty string or 0.
''' </summary>
Public Class LocalisationDb

    Private Shared m_lngList As LanguageListSimple

    Public Shared ReadOnly Property SelectedLng() As String
        Get
            Return m_lngList.Lng
        End Get
    End Property

    Public Shared ReadOnly Property IsLoaded() As Boolean
        Get
            If (m_lngList Is Nothing) Then
                Return False
            End If
            Return True
        End Get
    End Property

    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetLng(ByVal id As Long) As String

        ' ID 0 means "no text", which matches the controls' unbound default, and it returns
        ' without touching the table.
        If (id = 0) Then
            Return ""
        End If

        If m_lngList Is Nothing Then
            Try
                m_lngList = New LanguageListSimple()
                m_lngList.Load(INavOptions.ExtendedInterface.Default.LanguageDbPath, INavOptions.ExtendedInterface.Default.Language)
            Catch ex As Exception
                m_lngList = Nothing
                ' A load failure surfaces as the literal text "Error" here, but as 0 from the text
                ' overload.
                Return "Error"
            End Try
        End If

        Return (m_lngList.GetLng(id))

    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetLng(ByVal text As String) As Long

        If String.IsNullOrEmpty(text) Then
            Return 0
        End If

        If (m_lngList Is Nothing) Then
            Try
                m_lngList = New LanguageListSimple()
                m_lngList.Load(INavOptions.ExtendedInterface.Default.LanguageDbPath, INavOptions.ExtendedInterface.Default.Language)
            Catch ex As Exception
                m_lngList = Nothing
                Return 0
            End Try
        End If

        Return (m_lngList.GetLng(text))

    End Function

    Protected Shared Function GetLngA(ByVal id As Long) As String
        Try
            Return (GetLng(id))
        Catch ex As Exception
            Return (ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetLng, a load failure here is rethrown to the caller after the field is cleared.
    ''' </summary>
    Public Shared Sub Load(ByVal dbPath As String)
        If m_lngList Is Nothing Then
            Try
                m_lngList = New LanguageListSimple()
                m_lngList.Load(dbPath, INavOptions.ExtendedInterface.Default.Language)
            Catch
                m_lngList = Nothing
                Throw
            End Try
        End If
    End Sub

End Class
