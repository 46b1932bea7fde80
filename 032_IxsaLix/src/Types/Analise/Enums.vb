Namespace Types.Analyse
Public Enum ApplicantAnalise
    AutomaticClassification
    UserClassification
End Enum

Public Enum CountryAnalise
    Countrys
    PrioCountrys
    NamedCountrys
End Enum

''' <summary>
''' SetXMLDate has no branch for NOTSET and sets no flag for it.
''' </summary>
Public Enum AnalyseDate
    Filed
    Published
    Granted
    Priority
    FirstPublished
    NOTSET
End Enum

End Namespace
