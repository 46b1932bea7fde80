''' <summary>
''' A patent member to download, with the versions of its data held here.
''' </summary>
Public Class DownloadMember

    Public Class MemDate
        ''' <summary>The version of data that was never downloaded.</summary>
        Public Shared ReadOnly Never As Date = Date.MinValue
        Public [Date] As Date = Never
    End Class

    Public MemId As Long = 0
    Public Version As New MemDate
    ''' <summary>True when only the legal status is to be brought up to date.</summary>
    Public FreeLsUpdate As Boolean = False
    Public LegStatVersion As New MemDate

    Public Sub New(ByVal inMemId As Long)
        MemId = inMemId
    End Sub
End Class

''' <summary>
''' The members of one download.
''' </summary>
Public Class DownloadMemberList
    Inherits List(Of DownloadMember)

    Public IsNetLoad As Boolean = False
    Public IsUpdate As Boolean = False

    ''' <summary>
    ''' Members never downloaded, one for each id.
    ''' </summary>
    Public Shared Function FromLongArray(ByVal memIds As Long()) As DownloadMemberList
        Dim lst As New DownloadMemberList
        For Each memId As Long In memIds
            lst.Add(New DownloadMember(memId))
        Next
        Return lst
    End Function
End Class
