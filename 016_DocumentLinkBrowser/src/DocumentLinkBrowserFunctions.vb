Imports System.Text.RegularExpressions
Imports SipServerComm
Imports LngSelect
Imports IxsaLix.Diagnostics
''' <summary>
''' Shared wrappers around DocumentLinkEditor.Default; each logs a failure and shows its message
''' instead of rethrowing.
''' </summary>
Public Class DocumentLinkBrowserFunctions

    ''' <summary> Get all links for a document </summary>
    ''' <param name="docId">Document Id</param>
    Public Shared Function GetAllLinksForDocument(ByVal docId As Integer)
        Dim links As DocumentLink()
        ' On failure the result stays Nothing, so callers must handle Nothing as well as an empty
        ' array.
        links = Nothing
        Try
            links = DocumentLinkEditor.Default.GetDocumentLinks(docId)
        Catch exp As Exception
            Call ErrorReporting.ReportError(exp)
            MessageBox.Show(exp.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return links
    End Function

    ''' <summary> Deletes a link </summary>
    ''' <param name="linkId">Id of link</param>
    Public Shared Sub DeleteLink(ByVal linkId As Integer)
        Dim lnk As DocumentLink
        ' Only Delete is inside the Try; exceptions from constructing the link reach the caller.
        lnk = New DocumentLink(linkId, DocumentLinkEditor.Default)
        Try
            lnk.Delete()
        Catch exp As Exception
            Call ErrorReporting.ReportError(exp)
            MessageBox.Show(exp.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary> Adds a link </summary>
    ''' <param name="docId">Id of document</param>
    ''' <param name="title">Title</param>
    ''' <param name="href">Link</param>
    ''' <param name="info">Additional information</param>
    Public Shared Sub AddLink(ByVal docId As Integer, ByVal title As String, ByVal href As String, ByVal info As String)
        Try
            DocumentLinkEditor.Default.CreateDocumentLink(docId, title, href, info)
        Catch exp As Exception
            Call ErrorReporting.ReportError(exp)
            MessageBox.Show(exp.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary> Updates a link </summary>
    ''' <param name="docId">Id of parent document</param>
    ''' <param name="linkId">Id of link</param>
    ''' <param name="title">Title</param>
    ''' <param name="href">Link</param>
    ''' <param name="info">Additional information</param>
    Public Shared Sub UpdateLink(ByVal docId As Integer, ByVal linkId As Integer, ByVal title As String, ByVal href As String, ByVal info As String)
        Dim lnk As DocumentLink
        ' Every field is overwritten, so callers pass the current values for fields they do not
        ' change.
        lnk = New DocumentLink(linkId, DocumentLinkEditor.Default)
        lnk.DocId = docId
        lnk.Title = title
        lnk.Link = href
        lnk.Info = info
        Try
            lnk.Update()
        Catch exp As Exception
            Call ErrorReporting.ReportError(exp)
            MessageBox.Show(exp.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary> Retrieves an icon for the specified href </summary>
    ''' <param name="href">Link</param>
    Public Shared Function GetLinkImage(href As String) As Image
        ' Prefix checks are case-sensitive and run in this order; anything unmatched is treated as
        ' a file path. A null href throws.
        If href.StartsWith("patent://") Then
            Return My.Resources.script
        ElseIf href.StartsWith("http://") Or href.StartsWith("https://") Then
            Return My.Resources.document_globe
        ElseIf href.StartsWith("mailto:") Then
            Return My.Resources.mail
        Else
            Try
                Return IconReader.GetFileIcon(href, IconReader.IconSize.Small, False).ToBitmap
            Catch exp As Exception
                Call ErrorReporting.ReportError(exp)
                ' Falls back to the generic document icon when no file icon can be read.
                Return My.Resources.document
            End Try
        End If
    End Function

    ''' <summary> Validates a patent number </summary>
    ''' <param name="patNo">Patent Number</param>
    Public Shared Function ValidatePatentNumber(patNo As String) As Boolean
        ' Two word characters, optional space, digits, optional suffix: "EP 1234567 B1" and
        ' "EP1234567" both match.
        If Regex.IsMatch(patNo, "^\w{2}\s?\d+(\s?\w+)?$") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary> Converts a patent number </summary>
    ''' <param name="patLink">Name of the patent, with "patent://" prefix</param>
    ''' <param name="withFamily">True to convert to family notation</param>
    Public Shared Function GetPatentName(ByVal patLink As String, ByVal withFamily As Boolean) As String
        patLink = patLink.Replace("patent://", "")
        If (withFamily) Then
            ' The marker is only converted when it ends the string; elsewhere it is kept when
            ' withFamily is True.
            If (patLink.EndsWith("?family")) Then
                patLink = patLink.Replace("?family", "")
                patLink = patLink + " (f)"
            End If
        Else
            patLink = patLink.Replace("?family", "")
        End If
        Return patLink
    End Function

End Class
