''' <summary>
''' Static catalogue of interface captions. Each shared read-only property fetches one fixed entry
''' from the shared string table on every read, with no caching here, so values follow whatever
''' table LocalisationDb currently holds, and the first read triggers its lazy load. A private
''' constructor prevents instances. Some properties return the entry as stored, several lower-case
''' it, and Utility re-cases it for German. When the table cannot be loaded, GetLng yields the text
''' "Error", and an ID absent from the table yields an empty string; both pass through these
''' getters.
''' </summary>
Public Class ExtendedInterface

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Language code of the loaded table, as it was passed to Load; it needs a table to exist
    ''' first, because SelectedLng reads the shared list directly.
    ''' </summary>
    Public Shared ReadOnly Property Language() As String
        Get

            Return LocalisationDb.SelectedLng

        End Get

    End Property

    Public Shared ReadOnly Property Published() As String
        Get
            Return LocalisationDb.GetLng(77)
        End Get
    End Property

    Public Shared ReadOnly Property Granted() As String
        Get
            Return LocalisationDb.GetLng(696)
        End Get
    End Property

    Public Shared ReadOnly Property Dead() As String
        Get
            Return LocalisationDb.GetLng(697)
        End Get
    End Property

    Public Shared ReadOnly Property Utility() As String
        Get
            ' For DE the entry is lower-cased whole and then only its first character is
            ' upper-cased, e.g. "ABC DEF" becomes "Abc def"; other languages get the entry
            ' unchanged.
            If LocalisationDb.SelectedLng = "DE" Then
                Dim c As Char() = LocalisationDb.GetLng(698).ToLower().ToCharArray()
                ' UCase on a Char returns a Char, and the rest is rebuilt from index 1 with
                ' c.Length - 1 characters, so a one-letter entry gives just that letter
                ' upper-cased.
                Return UCase(c(0)) & New String(c, 1, c.Length - 1)
            End If
            Return LocalisationDb.GetLng(698)
        End Get
    End Property

    Public Shared ReadOnly Property NotSpecified() As String
        Get
            ' ToLower uses the current culture's casing rules, so the same entry can lower-case
            ' differently under another UI culture.
            Return LocalisationDb.GetLng(695).ToLower()
        End Get
    End Property

    Public Shared ReadOnly Property Read() As String
        Get
            Return LocalisationDb.GetLng(2414).ToLower()
        End Get
    End Property


    Public Shared ReadOnly Property UnRead() As String
        Get
            Return LocalisationDb.GetLng(2415).ToLower()
        End Get
    End Property

    Public Shared ReadOnly Property NotRelevant() As String
        Get
            Return LocalisationDb.GetLng(2416).ToLower()
        End Get
    End Property

    ''' <summary>
    ''' Brackets let the VB reserved words Next, Of and Select serve as property names; callers
    ''' write ExtendedInterface.Next without them.
    ''' </summary>
    Public Shared ReadOnly Property [Next] As String
        Get
            Return LocalisationDb.GetLng(149).ToLower()
        End Get
    End Property

    Public Shared ReadOnly Property Previous As String
        Get
            Return LocalisationDb.GetLng(148).ToLower()
        End Get
    End Property

    Public Shared ReadOnly Property ZenvaTec As String
        Get
            Return LocalisationDb.GetLng(159)
        End Get
    End Property

    Public Shared ReadOnly Property LastModified As String
        Get
            Return LocalisationDb.GetLng(2426)
        End Get
    End Property

    Public Shared ReadOnly Property NotAvailable As String
        Get
            Return LocalisationDb.GetLng(699)
        End Get
    End Property

    Public Shared ReadOnly Property Abstract As String
        Get
            Return LocalisationDb.GetLng(81)
        End Get
    End Property

    Public Shared ReadOnly Property Claims As String
        Get
            Return LocalisationDb.GetLng(2235)
        End Get
    End Property

    Public Shared ReadOnly Property Description As String
        Get
            Return LocalisationDb.GetLng(65)

        End Get
    End Property

    Public Shared ReadOnly Property CorporateAbstract As String
        Get
            Return LocalisationDb.GetLng(2429)

        End Get
    End Property

    Public Shared ReadOnly Property AdditionalField As String
        Get
            Return LocalisationDb.GetLng(1582)

        End Get
    End Property

    Public Shared ReadOnly Property Opposition As String
        Get
            Return LocalisationDb.GetLng(2483)

        End Get
    End Property

    Public Shared ReadOnly Property Elapsed As String
        Get
            Return LocalisationDb.GetLng(2484)

        End Get
    End Property

    Public Shared ReadOnly Property PatentStatus As String
        Get
            Return LocalisationDb.GetLng(2421)

        End Get
    End Property

    Public Shared ReadOnly Property [Of] As String
        Get
            Return LocalisationDb.GetLng(136)

        End Get
    End Property

    Public Shared ReadOnly Property MachineTranslation As String
        Get
            Return LocalisationDb.GetLng(2578)

        End Get
    End Property

    Public Shared ReadOnly Property DetailsView As String
        Get
            Return LocalisationDb.GetLng(2412)

        End Get
    End Property

    Public Shared ReadOnly Property Filed As String
        Get
            Return LocalisationDb.GetLng(2419)

        End Get
    End Property

    Public Shared ReadOnly Property Applicant As String
        Get
            Return LocalisationDb.GetLng(120)

        End Get
    End Property

    Public Shared ReadOnly Property Inventor As String
        Get
            Return LocalisationDb.GetLng(828)

        End Get
    End Property

    Public Shared ReadOnly Property [Select] As String
        Get
            Return LocalisationDb.GetLng(47)
        End Get
    End Property

End Class
