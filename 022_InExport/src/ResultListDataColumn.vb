' A DataColumn named by its header text that also carries an integer key, set once in the
' constructor.
Imports System.Data

Public Class ResultListDataColumn
    Inherits DataColumn

    Private mKey As Integer

    Public Sub New(ByVal inKey As Integer, ByVal inHeader As String)
        MyBase.New(inHeader)
        mKey = inKey
    End Sub

    Public ReadOnly Property Key As Integer
        Get
            Return mKey
        End Get
    End Property
End Class
