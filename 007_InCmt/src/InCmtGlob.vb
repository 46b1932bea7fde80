Imports System.Data.Common
Imports IxsaLix.Data.Database

''' <summary>
''' Shared helpers of the comment client: the message dialog and the parameters kept in the Init
''' table (Par, valStr) of the user's database.
''' </summary>
Module InCmtGlob

    ''' <summary>
    ''' A new message dialog for each message.
    ''' </summary>
    Public ReadOnly Property Message As IxsaLix.Forms.DialogBox
        Get
            Return New IxsaLix.Forms.DialogBox
        End Get
    End Property

    ''' <summary>
    ''' Returns "" when the parameter is not stored or cannot be read; with noMsg a read error is
    ''' not reported.
    ''' </summary>
    Public Function GetInitPar(ByVal db As Connector, ByVal par As String, Optional ByVal noMsg As Boolean = False) As String
        Dim val As String = ""
        Try
            Dim cmd As DbCommand = db.Connection.GetSqlCommand("select valStr from Init where Par = @par")
            AddPar(cmd, "@par", par)
            Dim obj As Object = cmd.ExecuteScalar()
            If obj IsNot Nothing AndAlso Not IsDBNull(obj) Then val = CStr(obj)
        Catch ex As Exception
            If Not noMsg Then IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
        Return val
    End Function

    ''' <summary>
    ''' Replaces the stored value of the parameter.
    ''' </summary>
    Public Sub SetInitPar(ByVal db As Connector, ByVal par As String, ByVal val As String)
        Dim cmd As DbCommand = db.Connection.GetSqlCommand("delete from Init where Par = @par")
        AddPar(cmd, "@par", par)
        cmd.ExecuteNonQuery()
        cmd = db.Connection.GetSqlCommand("insert into Init (Par, valStr) values (@par, @val)")
        AddPar(cmd, "@par", par)
        AddPar(cmd, "@val", val)
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub AddPar(ByVal cmd As DbCommand, ByVal name As String, ByVal val As Object)
        Dim p As DbParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = val
        cmd.Parameters.Add(p)
    End Sub

End Module
