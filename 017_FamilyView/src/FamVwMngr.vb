' Builds a family list from downloaded XML for the members in Glob.MemIdLst, marks each family's
' representative document, sorts the families by document id and shows them in a modal form. The
' form hands back chosen ids through its senddocids event, which GetDocIds returns only when the
' dialog closes with OK. Download must run before SetRepraes, since SetRepraes reads the families
' it loads.
Imports System.Xml
Imports System.Xml.XPath
Imports IxsaLix.Diagnostics

Public Class FamVwMngr
    Private WithEvents frmVw As New FormView

    Private m_docIds As Integer()

    ''' <summary>
    ''' Receives the ids the form raises and keeps them for GetDocIds.
    ''' </summary>
    Private Sub GetDocIds(ByVal lst As Integer()) Handles frmVw.senddocids
        m_docIds = lst
    End Sub

    Public Function GetDocIds() As Integer()
        Download()
        SetRepraes()
        frmVw.FamilyViewCtrl1.Families.Sort(New Comparison.FamilyComparerDocId)
        frmVw.ShowDialog()
        If frmVw.DialogResult = Windows.Forms.DialogResult.OK Then
            Return m_docIds
        Else
            Return Nothing
        End If
    End Function

    Private Sub Download()
        Dim dl As New XMLDownload
        Dim parser As New XMLParser
        Dim xml As String = ""

        dl.GetXml(DownloadMemberList.FromLongArray(Glob.MemIdLst), xml)
        ' A parse failure is reported and leaves Families as it was.
        Try
            frmVw.FamilyViewCtrl1.Families = parser.ReadXML(xml)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Families that already have a nonzero id keep it; otherwise the first id in Glob.DocIdsLst
    ''' order found among any member's documents wins, so the list {7,3} with family documents {3,7}
    ''' gives 7.
    ''' </summary>
    Public Sub SetRepraes()
        For Each d As Integer In Glob.DocIdsLst
            For Each fam As Family In frmVw.FamilyViewCtrl1.Families
                If fam.RepraesentDocId = 0 Then
                    For Each memb As Member In fam.Members
                        For Each doc As Document In memb.Documents
                            If d = doc.DocId Then
                                fam.RepraesentDocId = doc.DocId
                            End If
                        Next
                    Next
                End If
            Next
        Next
    End Sub

End Class


Public Class FkdMat
    Public CC As String
    Public KD As String
    Public Type As Long
End Class
