' Requests a server-side translation of one document's text sections and returns it as a
' DocumentTranslation record. GetTranslation builds the request with CreateReqXML and sends it as
' a full-text translation call through SimpleInterface. It then reads status and error text from
' the reply's "info" row and the four sections from its "FullText" row. The user given to the
' constructor supplies the user id and the two translation switches sent with each request.
Imports IxsaLix.Data.XML
Imports IxsaLix.Data.XML.Manager

Public Class ServerDocTranslation

#Region "Members"

   Private meUser As IxsaLix.Types.User

#End Region

#Region "Constructor"

    Public Sub New(ByVal usr As IxsaLix.Types.User)
        meUser = usr
    End Sub

    #End Region

#Region "Public Methods"

    ''' <summary>
    ''' Any part the reply does not fill keeps the DocumentTranslation default: an empty string, or
    ''' False for Status. This happens when the XML is invalid or a table is missing or has no row.
    ''' The doc argument is never sent and is only copied onto the result.
    ''' </summary>
    Public Function GetTranslation(ByVal docId As Int64, ByVal targetLng As String, ByVal reloadIfFailed As Boolean, ByVal getTitle As Boolean, ByVal getAbst As Boolean, ByVal getClm As Boolean, ByVal getDsc As Boolean, ByVal doc As String) As DocumentTranslation
        Dim rslTrl As New DocumentTranslation
        Dim xmlRsl As String

        xmlRsl = SimpleInterface.GetServerResponse(ServerObject.Type.SBOTranslateFullText, CreateReqXML(docId, targetLng, reloadIfFailed, getTitle, getAbst, getClm, getDsc))
        Dim xmlRdr As New IxsaLix.Data.XML.Manager(xmlRsl)

        If xmlRdr.IsValid Then
            If xmlRdr.SetTable("info") Then
                If Not xmlRdr.EOF Then
                    rslTrl.Status = xmlRdr.ValBool("status")
                    rslTrl.ErrMsg = xmlRdr.ValStr("errMsg")
                End If
            End If

            If xmlRdr.SetTable("FullText") Then
                If Not xmlRdr.EOF Then
                    ' Only the first row of "FullText" is read, and each section is trimmed of
                    ' surrounding whitespace.
                    rslTrl.Title = xmlRdr.ValStr("title").Trim
                    rslTrl.Abstract = xmlRdr.ValStr("abst").Trim
                    rslTrl.Claims = xmlRdr.ValStr("clm").Trim
                    rslTrl.Description = xmlRdr.ValStr("dsc").Trim
                End If
            End If
        End If

        rslTrl.Doc = doc
        xmlRdr.Clear()

        Return rslTrl
    End Function
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Runs the text through EntityConverter.Convert, then RemoveXMLTags, and writes the result
    ''' back through the ByRef argument.
    ''' </summary>
    Private Sub CorrectFT(ByRef ft As String)
        ft = IxsaLix.Data.XML.EntityConverter.Convert(ft, True)
        ft = IxsaLix.Data.XML.EntityConverter.RemoveXMLTags(ft)
    End Sub

    ''' <summary>
    ''' Builds a single "info" row holding the user id, document id, target language, reload flag,
    ''' the four section switches and the user's LightHouse and OnDemand translation switches.
    ''' </summary>
    Private Function CreateReqXML(ByVal docId As Int64, ByVal targetLng As String, ByVal reloadIfFailed As Boolean, ByVal getTitle As Boolean, ByVal getAbst As Boolean, ByVal getClm As Boolean, ByVal getDsc As Boolean) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("usrid")
        xmlMan.AddField("docid")
        xmlMan.AddField("lng")
        xmlMan.AddField("reloadiffailed")
        xmlMan.AddField("Title")
        xmlMan.AddField("Abst")
        xmlMan.AddField("Clm")
        xmlMan.AddField("Dsc")
        xmlMan.AddField("LightHouse")
        xmlMan.AddField("OnDemand")

        xmlMan.AddNew()
        xmlMan.ValNum("usrid") = meUser.Id
        xmlMan.ValNum("docid") = docId
        xmlMan.ValStr("lng") = targetLng
        xmlMan.ValBool("reloadiffailed") = reloadIfFailed
        xmlMan.ValBool("title") = getTitle
        xmlMan.ValBool("abst") = getAbst
        xmlMan.ValBool("clm") = getClm
        xmlMan.ValBool("dsc") = getDsc
        xmlMan.ValBool("LightHouse") = meUser.LightHouseTranslationActive
        xmlMan.ValBool("OnDemand") = meUser.OnDemandTranslationActive

        Return xmlMan.Source
    End Function   


#End Region

End Class

''' <summary>
''' Field defaults are what GetTranslation returns for anything the reply leaves out.
''' </summary>
Public Class DocumentTranslation
    Public Doc As String = ""
    Public ErrMsg As String = ""
    Public Status As Boolean = False
    Public Title As String = ""
    Public Abstract As String = ""
    Public Claims As String = ""
    Public Description As String = ""

End Class
