''' <summary>
''' Holds the single shared converter that Itf.Init creates and Itf.ConvertSearch uses.
''' </summary>
Module cSearchConverterGlob
    Public srchConv As SearchConvereter
End Module
