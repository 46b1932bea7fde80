' Holds the data needed to display one patent: the member object, its image, title, abstract and
' full text, and its read, relevance, family and selection flags. All fields are public and start
' as Nothing, empty or False.
Imports SipServerComm
Imports IxsaLix

Public Class ViewParameter

    Public Patent As SipPatentMember = Nothing
    Public Image As Drawing.Image = Nothing
    Public Title As String = ""
    Public [Abstract] As String = ""
    Public FullTextLG As String = ""
    Public IsRead As Boolean = False
    Public IsNotRelevant As Boolean = False
    Public IsSameFam As Boolean = False
    Public IsImageVailable As Boolean = False
    Public IsSelected As Boolean = False

End Class
