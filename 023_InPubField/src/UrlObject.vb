''' <summary>
''' Definition of a hyperlink object
''' </summary>
Public Class UrlObject
    ''' <summary>
    ''' famId and memId are the same pair the URL requests in XMLRequest send.
    ''' </summary>
    Public famId As Long
    Public memId As Long

    ''' <summary>
    ''' Matches the urlId used by the modify and remove requests.
    ''' </summary>
    Public urlId As Long

    Public owner As Long                    ' user id of owner

    Public lModUser As Long                 ' last user that changed image
    Public CreateTime As Date               ' First database insert time
    Public LModTime As Date                 ' Last database instert time
    Public Link As String                   ' hidden link
    Public Text As String                   ' text to display for link


End Class
