Imports System
Imports IxsaLix
Imports IxsaLix.Data.Database
Imports SipServerComm

Module Glob
    ''' <summary>The currently logged in user</summary>
    Public User As IxsaLix.Types.User

    ''' <summary>
    ''' Array mit den Patenten welche in AllgAkte eingestellt wurden
    ''' </summary>
    Public MemIdLst() As Long

    ''' <summary>
    ''' Array mit den docNo's welche in AllgAkte eingestellt werden sollen
    ''' </summary>
    Public DocIdsLst() As Integer

    ''' <summary>
    ''' Holds reference to the server communication component
    ''' </summary>
    Public Server As ServerCommunicator

    ''' <summary>
    ''' Execute given sql command and store result in out parameter - return true if there is a row returned
    ''' </summary>
    ''' <param name="inConnector">Connector used for execution</param>
    ''' <param name="inSQLQuery">SQL query to execute</param>
    ''' <param name="outRecordset">Recordset used to store result data.</param>
    ''' <returns>True if at least one row returned.</returns>
    Public Function GetRecordset(ByVal inConnector As IxsaLix.Data.Database.Connector, ByVal inSQLQuery As String, ByRef outRecordset As IxsaLix.Data.Database.RecordSet) As Boolean
        ' outRecordset is only assigned when rows come back. Otherwise the caller's variable is
        ' left as it was passed in.
        Dim hasRows As Boolean = False
        Try
            Dim rs As IxsaLix.Data.Database.RecordSet = inConnector.GetRecordSet(inSQLQuery)
            If Not rs Is Nothing Then
                If rs.HasRows Then
                    hasRows = True
                    outRecordset = rs
                End If
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            hasRows = False
        End Try
        Return hasRows
    End Function

End Module
