Namespace Download.Ops
''' <summary>
''' iPgNo 0 marks an inquiry; any other value is the page to retrieve. iId is always 0.
''' </summary>
Friend Class OpsRequest
    ' der auftragstyp -> inquiry oder rtv
    Public lTyp As BaseSepDwnldThreadResponse.eRspTyp
    ' die auftragsdaten
    Public sXml As String
    Public oPat As OpsLoadItem
    ' zur Steuerung
    Public iPgNo As Integer
    Public iId As Integer

    Public CC As String = ""
    Public DocNo As String = ""
    Public KD As String = ""

    Public OPSLink As String = ""
End Class
End Namespace
