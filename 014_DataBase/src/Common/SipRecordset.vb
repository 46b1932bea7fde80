' Wraps an ADODB.Recordset so callers read and write fields through typed accessors that never
' throw. A failed read returns a fallback (0, Nothing, False, an empty string or 1 January of year
' 1), and a failed write is silently dropped. Navigation, AddNew, Update and Close pass straight
' through, so the usual ADO order applies: AddNew or move to a row, set the fields, then Update or
' UpdateBatch. Update and Close take an uncritical flag that suppresses their errors.
Namespace Common
Public Class SipRecordset
    ''' <summary>
    ''' Taken as given and never replaced, so its cursor and lock type decide what the other members
    ''' can do.
    ''' </summary>
    Private orgRs As ADODB.Recordset

    Public Sub New(ByVal iRs As ADODB.Recordset)
        orgRs = iRs
    End Sub

    Public Sub AddNew()
        orgRs.AddNew()
    End Sub
    Public ReadOnly Property EOF() As Boolean
        Get
            Return orgRs.EOF
        End Get
    End Property

    Public ReadOnly Property RecordCount() As Integer
        Get
            ' ADO reports -1 when the cursor can't determine the count, for example with a
            ' forward-only cursor.
            Return orgRs.RecordCount
        End Get
    End Property

    Public ReadOnly Property Source() As Object
        Get
            Return orgRs.Source
        End Get
    End Property

    Public ReadOnly Property Fields() As ADODB.Fields
        Get
            Return orgRs.Fields
        End Get
    End Property

    'val alias
    Default Property ValNum(ByVal field As String) As Long
        Get
            Try
                ' As the default property, rs("id") lands here; DBNull or non-numeric values fail
                ' the conversion to Long and read as 0.
                Return GetFieldValue(field)
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Long)
            Try
                ' Writes directly instead of through SetFieldValue, with the same effect.
                orgRs.Fields(field).Value = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property [Val](ByVal field As String) As Object
        Get
            Try
                ' Returns the raw value, including DBNull; Nothing appears only when the read
                ' fails, e.g. for an unknown field name.
                Return GetFieldValue(field)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Object)
            Try
                SetFieldValue(field, value)
            Catch ex As Exception

            End Try
        End Set
    End Property
    Public Property ValBool(ByVal field As String) As Boolean
        Get
            Try
                Return GetFieldValue(field)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                SetFieldValue(field, value)
            Catch ex As Exception

            End Try
        End Set
    End Property
    Public Property ValStr(ByVal field As String) As String
        Get
            Try
                Return GetFieldValue(field)
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                SetFieldValue(field, value)
            Catch ex As Exception

            End Try
        End Set
    End Property
    Public Property ValDte(ByVal field As String) As Date
        Get
            Try
                ' DBNull can't convert to Date, so a null column reads as 1 January of year 1, the
                ' same as Date.MinValue.
                Return GetFieldValue(field)
            Catch ex As Exception
                Return New Date(1, 1, 1)
            End Try
        End Get
        Set(ByVal value As Date)
            Try
                SetFieldValue(field, value)
            Catch ex As Exception

            End Try
        End Set
    End Property

    'update

    Public Sub CancelUpdate()
        orgRs.CancelUpdate()
    End Sub

    Public Sub Update(Optional ByVal uncritical As Boolean = False)
        ' Resume Next covers only the Update call, so with uncritical set a failed update is
        ' ignored.
        If uncritical Then On Error Resume Next
        orgRs.Update()
    End Sub

    Public Sub UpdateBatch()
        ' adAffectAll sends every pending change of a batch-mode recordset, not just the current
        ' row.
        orgRs.UpdateBatch(ADODB.AffectEnum.adAffectAll)
    End Sub

    Public Sub MoveNext()
        orgRs.MoveNext()
    End Sub
    Public Sub MoveFirst()
        orgRs.MoveFirst()
    End Sub
    Public Sub MoveLast()
        orgRs.MoveLast()
    End Sub
    Public Sub MovePrevious()
        orgRs.MovePrevious()
    End Sub

    Public Sub Close(Optional ByVal uncritical As Boolean = False)
        If uncritical Then On Error Resume Next
        orgRs.Close()
    End Sub

    Private Function GetFieldValue(ByVal field As String) As Object
        Return orgRs.Fields(field).Value
    End Function

    Private Sub SetFieldValue(ByVal field As String, ByVal val As Object)
        orgRs.Fields(field).Value = val
    End Sub

End Class
End Namespace
