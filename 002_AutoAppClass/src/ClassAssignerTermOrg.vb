''' <summary>
''' Organisation record that entries are grouped under; each new instance takes the next value of a
''' shared counter as its CmpIdx.
''' </summary>
Public Class ClassAssignerTermOrg

    'Index
    Private Shared CmpIdxMax As Long = 0
    Public CmpIdx As Long

    'Relation
    Public AssTermId As Integer
    Public CreatedFrom As ClassAssignerUni
    Public RelCnt As Integer = 0
    Public IsManualRelated As Boolean

    'AppClass
    Public DoNotCommit As Boolean = False
    Public Shared Max As Integer = 0

    Public Sub New()
        'ID setzen
        Me.CmpIdx = CmpIdxMax
        CmpIdxMax += 1
    End Sub


    ''' <summary>
    ''' Max is pre-incremented, so with Max at 41 the record gets 42; while Max is 0 or AssTermId is
    ''' set, nothing changes.
    ''' </summary>
    Public Sub AssignIndex()

        'Index setzen (wenn nötig)
        If Me.AssTermId = 0 Then
            If Max > 0 Then
                Max += 1
                Me.AssTermId = Max
            End If
        End If

    End Sub


End Class
