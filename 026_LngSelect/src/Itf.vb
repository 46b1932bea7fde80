''' <summary>
''' Instance wrapper over the settings language and the shared string table: Language maps a
''' trimmed, case-insensitive "de" to DE and anything else to EN, and GetTxt looks up text by ID.
''' </summary>
Public Class Itf

    Public ReadOnly Property InavLanguage As String
        Get
            Return INavOptions.ExtendedInterface.Default.Language
        End Get
    End Property

    Public ReadOnly Property Language As LngSelect.InavLanguage
        Get
            If InavLanguage.Trim().ToLower() = "de" Then
                Return LngSelect.InavLanguage.DE
            Else
                Return LngSelect.InavLanguage.EN
            End If
        End Get
    End Property

    Public Function GetTxt(ByVal lngid As Integer) As String
        Return LocalisationDb.GetLng(lngid)
    End Function

End Class
