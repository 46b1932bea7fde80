''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
''' <summary>Klasse zur Kommunikation mit dem Server für Segment-Informationen</summary>
''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
Public Class ServerSegmentDetailXML

    ''' ===========================================================================
    ''' <summary>Erzeugt den XML-Eingabestring</summary>
    ''' ---------------------------------------------------------------------------
    ''' <param name="usrId">Id des Benutzers</param>
    ''' ===========================================================================
    Public Function GetAllUsrInGrpXML(ByVal usrId As Long, ByVal usrPw As String, ByVal sgtId As Long) As String
        ' Builds one 'info' row with user id, password, segment id and procid; ServerSegmentDetail
        ' sends it as an InSgtDetail request.
        Dim xmlDoc As New IxsaLix.Data.XML.Manager

        xmlDoc.AddTable("info")
        xmlDoc.AddField("usrid")
        xmlDoc.AddField("pw")
        xmlDoc.AddField("sgtid")
        xmlDoc.AddField("procid")

        xmlDoc.AddNew()

        xmlDoc.ValNum("usrid") = usrId
        xmlDoc.ValStr("pw") = usrPw
        xmlDoc.ValNum("sgtid") = sgtId
        ' procid is not a parameter, so every request built here carries the same value.
        xmlDoc.ValNum("procid") = 1

        Return xmlDoc.Source
    End Function

End Class
