Namespace Types.Analyse
Public Enum ApplicantAnalise
    AutomaticClassification
    UserClassification
    ' Other parts' names, in the same order.
    IsAtt = AutomaticClassification
    IsLimt = UserClassification
End Enum

Public Enum CountryAnalise
    Countrys
    PrioCountrys
    NamedCountrys
    ' Other parts' names, in the same order.
    Ipr = Countrys
    Src = PrioCountrys
    Total = Countrys
    Count = PrioCountrys
    eCC = Countrys
    eRegion = PrioCountrys
    byCount = Countrys
    byGrowth = PrioCountrys
    byCountryShare = NamedCountrys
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
    ' Other parts' names. DeadDate (date of the end status) has no flag in SetXMLDate.
    ApplicationDate = Filed
    PublishedDate = Published
    GrantDate = Granted
    OpeningDate = FirstPublished
    currentDate = NOTSET
    DeadDate = 6
End Enum

End Namespace
