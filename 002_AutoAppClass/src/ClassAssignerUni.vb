''' <summary>
''' Name entry grouped by similarity; IsRelated is True once RelatedTo points at an organisation
''' record.
''' </summary>
Public Class ClassAssignerUni

    Public AssId As Integer
    Public AssName, AssCmpName As String
    Public IsManualRelated As Boolean
    Public AssRelDocuments As Integer
    Public DoNotCommit As Boolean = False
    Public RelatedTo As ClassAssignerTermOrg = Nothing

    Public Function IsRelated() As Boolean

        Return Not Me.RelatedTo Is Nothing

    End Function

End Class
