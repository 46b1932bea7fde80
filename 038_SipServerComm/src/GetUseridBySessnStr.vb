Imports IxsaLix.Data
Imports IxsaLix.Data.XML

Public Class GetUseridBySessnStr


    Public Sub New()
    End Sub

    Public Function GetUserId(inUsrId As Int64, sessnStr As String) As Int64

        Dim resStr As String = ""
        Dim serverXML As String = CreateServerXML(inUsrId, sessnStr)
        ' 0 means no user. It is returned when the request fails, and ReadUserId also returns
        ' 0 for an invalid response or one without an Info table.
        If Not SimpleInterface.ExecuteProcess(ServerObject.Type.InGetUseridBySession, serverXML, resStr) Then
            Return 0
        End If

        Return ReadUserId(resStr)

    End Function

    ''' <summary>
    ''' CreateServerXML creates document xml for server
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateServerXML(inUsrId As Int64, sessnStr As String) As String

        Dim x As New Manager()
        x.AddTable("Info")
        x.AddField("usrId")
        x.AddField("sessnStr")
        x.AddNew()
        x.ValNum("usrId") = inUsrId
        x.ValStr("sessnStr") = sessnStr

        Return x.Source()

    End Function

    ''' <summary>
    ''' reads user-id of first row of result 
    ''' </summary>
    ''' <param name="resStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadUserId(resStr As String) As Int64

        Dim usrId As Int64 = 0
        Dim x As New Manager(resStr)
        If x.IsValid AndAlso x.SetTable("Info") Then
            ' Reads the current row after SetTable. The string is converted implicitly to
            ' Int64, so non-numeric text throws InvalidCastException.
            usrId = x.ValStr("UsrId")
        End If

        Return usrId

    End Function
End Class
