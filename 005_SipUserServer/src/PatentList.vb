Imports SipServerComm
''' <summary>
''' A list of patent members with linear searches by document, member or family id. Results come
''' back as arrays holding every match in list order.
''' </summary>
Public Class PatentList
    Inherits Generic.List(Of SipServerComm.SipPatentMember)

    Public Function GetFromDocId(ByVal docId As Int64) As SipPatentMember()

        Return GetPatent(docId, 1)

    End Function

    Public Function GetFromMemId(ByVal memId As Int64) As SipPatentMember()

        Return GetPatent(memId, 2)

    End Function

    Public Function GetFromFamId(ByVal famId As Int64) As SipPatentMember()

        Return GetPatent(famId, 3)

    End Function

    ''' <summary>
    ''' type is 1 for DocId, 2 for MemId and 3 for FamId; any other value matches nothing, so the
    ''' result is an empty array.
    ''' </summary>
    Public Function GetPatent(ByVal id As Int64, ByVal type As Int32) As SipPatentMember()

        Dim result As New Generic.List(Of SipPatentMember)
        Dim found As Boolean

        For Each p As SipPatentMember In Me

            found = False

            If type = 1 Then
                found = (p.DocId = id)
            ElseIf type = 2 Then
                found = (p.MemId = id)
            ElseIf type = 3 Then
                found = (p.FamId = id)
            End If

            If found Then
                result.Add(p)
            End If

        Next

        Return result.ToArray

    End Function

    ''' <summary>
    ''' Returns the MemId of the first member with this DocId, or 0 when none matches.
    ''' </summary>
    Public Function GetMemFromDoc(ByVal docId As Int64) As Int64

        For Each p As SipPatentMember In Me
            If p.DocId = docId Then
                Return p.MemId
            End If
        Next

        Return 0

    End Function

End Class
