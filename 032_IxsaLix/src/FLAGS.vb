''' <summary>
''' Flag bits read from a flag field by name. IMAGESERVER is the bit that enables the image
''' server download (QualeVo's OM_IMAGESERVER).
''' </summary>
Public Enum FLAGS As Integer
    IMAGESERVER = 2
End Enum
